' For every ledger ticked in Chk_SelectLedger, this builds a Ledger Vouchers XML export request
' for the chosen date range, reads the reply through Response_TallyRequest, cleans the text and
' parses its voucher elements into rows of DGV_LedVch_Summary_2. When all ledgers are done, the
' grid is pasted into a new worksheet through the clipboard, then formatted, sorted and cut down
' to fewer columns. LedgerVoucherSummaryClassify then runs, and lookup columns are filled from the
' Deleted_ShtName1 sheet. The Ledger and RequestXML fields, the grid, the clipboard and Excel's
' active sheet carry state from step to step, so each step relies on the sheet the previous one
' left active.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.ComponentModel
Imports WINCER_PF.DirectoryExtension.FileSystem
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Office.Interop.Word
Imports System.Data
Imports System.Text.RegularExpressions
Imports WINCER_PF.processThread

Imports System.Xml
Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D
Imports WINCER_GRD.DataGridView
Imports Label = System.Windows.Forms.Label
Imports System.Web.UI.WebControls
Imports System.Reflection
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Status
Imports System.Net.Mail
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads Dtp_StartDate, Dtp_EndDate and the two request radio buttons. Later it relies on
    ''' Deleted_ShtName1 and LedgersCnt to build the lookup formulas. Rows accumulate in
    ''' DGV_LedVch_Summary_2 across every ledger, and nothing here clears the grid first.
    ''' </summary>
    Private Sub LedgerVoucherSummary_Expenses()
        Dim strLedgerName As String = Nothing
        ' Cleared once only. Inside the loop it is set only when Rb_TallyGateway or Rb_Custom is
        ' checked, so with neither checked it stays Nothing for every ledger.
        RequestXML = Nothing
        STartProgressBar()
        ' These two calls run before the loop reads CheckedItems, so the ledgers processed are
        ' exactly those checked once they return.
        LoadValidLedger()
        SelectAll(Chk_SelectLedger)
        ' Excel prompts and redraws are off for the whole run. Alerts are switched back on at each
        ' scratch-sheet deletion and off again near the end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        For Each items In Chk_SelectLedger.CheckedItems
            ' The shared Ledger field is escaped for XML below and unescaped again only when the
            ' first grid row for this ledger is written.
            Ledger = items.ToString
            ' Each check below runs in turn, so a name holding both & and a double quote has both
            ' handled.
            If Ledger.Contains("&") Then
                Try
                    ' For example, "R&D Costs" is sent as "R&amp;D Costs" inside the LEDGERNAME
                    ' element.
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains("'") Then
                Try
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains(Chr(34)) Then
                Try
                    ' Double quotes are dropped, not escaped, so a ledger named Rent "Office" is
                    ' requested as Rent Office.
                    Ledger = Ledger.Replace(Chr(34), "")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If

            Try
                If Rb_TallyGateway.Checked Then
                    ' Asks for the Ledger Vouchers report in XML for this one ledger, with voucher
                    ' numbers exploded and the other explode and narration flags off. The day,
                    ' month and year are joined with slashes without zero padding, so single-digit
                    ' days and months are sent as one digit.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
               "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
               "<ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
               "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
               "<ADD> SET: SVFROMDATE :" & Chr(34) & "" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</ADD>" &
               "<ADD> SET: SVTODATE :" & Chr(34) & "" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</ADD>" &
               "<ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
               "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked Then
                    ' This branch builds exactly the same request text, so both options send
                    ' identical XML.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME>" &
               "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
               "<ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
               "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
               "<ADD> SET: SVFROMDATE :" & Chr(34) & "" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</ADD>" &
               "<ADD> SET: SVTODATE :" & Chr(34) & "" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</ADD>" &
               "<ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
               "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If
                strLedgerName = Nothing
                ' From here on strLedgerName holds the reply text, not a name. It was reset to
                ' Nothing just above, so a failed request leaves it Nothing.
                strLedgerName = Response_TallyRequest()
                Try
                    ' Removes every question mark from the reply. If the reply is Nothing, Replace
                    ' throws and the Try absorbs it.
                    strLedgerName = strLedgerName.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' After the message the loop carries on. If the request threw, strLedgerName stays
                ' Nothing and the empty-reply check further down skips this ledger.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                System.Windows.Forms.MessageBox.Show("No response received from Tally", "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                EndProgressBar()
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim strDestinationA1 As String = Nothing
            strDestinationA1 = RTxt_XML1.Text
            strDestinationA1 = strLedgerName
            ' The reply is placed on the clipboard only when it is non-empty, and the clipboard is
            ' cleared again a few steps later.
            If Not String.IsNullOrEmpty(strDestinationA1) Then Clipboard.SetText(strDestinationA1)
            ' Adds a scratch sheet after the active one. A newly added sheet becomes active, and
            ' the ActiveSheet.Delete further down removes this sheet.
            Dim ws3 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' CR and LF each become one space, so a CRLF pair becomes two spaces. This
                    ' spacing, together with the reply's own indentation, decides whether the
                    ' six-space pattern below matches.
                    strDestinationA1 = strDestinationA1.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    strDestinationA1 = strDestinationA1.Replace(vbLf, " ")
                Catch ex As Exception

                End Try
                ' Empty date elements are dropped. Rows are counted from DSPVCHDATE elements, so
                ' these no longer produce grid rows.
                If strDestinationA1.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    strDestinationA1 = strDestinationA1.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If

                If strDestinationA1.Contains("</DSPVCHCRAMT>") Then
                    ' Every credit-amount closing tag gets an empty narration element after it.
                    ' This keeps one narration per voucher, so the narration list lines up with
                    ' the date list.
                    strDestinationA1 = strDestinationA1.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                If strDestinationA1.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    ' Where a real narration already followed the credit amount, the empty one
                    ' just inserted is removed. For example,
                    ' "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                    ' <VCHLEDNARREXPLOSION>x" becomes "</DSPVCHCRAMT>
                    ' <VCHLEDNARREXPLOSION>x".
                    strDestinationA1 = strDestinationA1.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            strLedgerName = strDestinationA1

            Try
                ' Removes every double quote from the whole reply and trims the surrounding
                ' whitespace.
                strLedgerName = strLedgerName.Replace(Chr(34), "").Trim
            Catch ex As Exception

            End Try

            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Deletes the scratch sheet. Alerts are off around the call so Excel asks for no
                ' confirmation.
                Globals.ThisAddIn.Application.ActiveSheet.Delete()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

            End Try

            EndProgressBar()
            ' At this point Ledger is still in its escaped form, so a name containing & is shown
            ' with &amp;.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In Visual Basic, comparing a String to Nothing with = is also true for an empty
            ' string, so both a Nothing reply and an empty reply skip the ledger.
            If strLedgerName = Nothing Then
                EndProgressBar()
                Continue For
            Else
                Try
                    Dim inputString As String
                    inputString = strLedgerName
                    Dim rgx As Regex
                    ' Strips encoded CR and LF references and &quot; entities before parsing. For
                    ' example, "Line1&#13;&#10;Line2" becomes "Line1Line2".
                    rgx = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim res As String = rgx.Replace(inputString, "")
                    strLedgerName = res

                Catch ex As Exception

                End Try
            End If
            Try

                Dim xmlDoc As XmlDocument = New XmlDocument()
                Try
                    xmlDoc.Load(New StringReader(strLedgerName))
                Catch ex As Exception
                    ' If the text does not parse, GetNewXMLFile receives it and the document is
                    ' loaded from test_Db.XML instead. That file is deleted after all ledgers are
                    ' processed. If this load also fails, the outer Catch records the ledger in
                    ' NoRecord_All.
                    GetNewXMLFile(strLedgerName)
                    xmlDoc.Load(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    strLedgerName = strLedgerName.Replace("&amp:", "&")
                Catch ex As Exception

                End Try
                ' An absolute path, so it returns only the root element, and only when that
                ' element is ENVELOPE. The loop below therefore runs at most once, and a different
                ' root yields no rows.
                Dim nodelist1 As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim dspVchDate As String = Nothing
                ' Seven parallel lists, one per grid column, all read with the same index when
                ' rows are written. They are declared inside the ledger loop, so each ledger
                ' starts with empty lists.
                Dim dspVchdate1 As ArrayList = New ArrayList()
                Dim dspLedAccount As String = Nothing
                Dim dspLedAccount1 As ArrayList = New ArrayList()
                Dim vchtype As String = Nothing
                Dim vchtype1 As ArrayList = New ArrayList()
                Dim expVchnumber As String = Nothing
                Dim expVchnumber1 As ArrayList = New ArrayList()
                Dim drAmt As String = Nothing
                Dim drAmt1 As ArrayList = New ArrayList()
                Dim crAmt As String = Nothing
                Dim crAmt1 As ArrayList = New ArrayList()
                Dim vchLedNarrExplosion As String = Nothing
                Dim vchLedNarrExplosion1 As ArrayList = New ArrayList()

                For Each nodeMain1 As XmlNode In nodelist1
                    Dim Count As Integer = 0
                    Dim nodelist2 As XmlNodeList = nodeMain1.SelectNodes("DSPVCHDATE")
                    For Each nodeMain2 As XmlNode In nodelist2
                        Try
                            dspVchDate = nodeMain2.InnerText
                            ' A recognised date is written as year-month-day so the date column
                            ' sorts in date order. Other text is kept as received.
                            dspVchDate = If(IsDate(dspVchDate), CDate(dspVchDate).ToString("yyyy-MM-dd"), dspVchDate)
                            dspVchdate1.Add(dspVchDate)
                        Catch
                        End Try
                    Next

                    Dim nodelist As XmlNodeList = nodeMain1.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each node As XmlNode In nodelist
                        Try
                            dspLedAccount = node.InnerText
                            dspLedAccount1.Add(dspLedAccount)
                        Catch

                        End Try
                    Next
                    Dim nodelist3 As XmlNodeList = nodeMain1.SelectNodes("DSPVCHTYPE")
                    For Each nodeMain3 As XmlNode In nodelist3
                        Try
                            If nodeMain3.InnerText <> "" Then
                                vchtype = nodeMain3.InnerText
                            Else
                                ' The "-" placeholder keeps the cell non-blank. This matters
                                ' because rows with a blank column D are deleted after the paste.
                                vchtype = "-"
                            End If
                            vchtype1.Add(vchtype)
                        Catch
                        End Try
                    Next
                    Dim nodelist4 As XmlNodeList = nodeMain1.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each nodeMain4 As XmlNode In nodelist4
                        Try
                            If nodeMain4.InnerText <> "" Then
                                expVchnumber = nodeMain4.InnerText
                                ' For a value "No. : 42)", the first six characters "No. : " are
                                ' removed, leaving "42)". The trimmed text then loses its last
                                ' character, giving "42". A value shorter than six characters
                                ' throws inside the Try, and no entry is added for it.
                                expVchnumber = expVchnumber.Remove(0, 6)
                                expVchnumber = expVchnumber.Trim.Remove(expVchnumber.Trim.Length - 1)
                            Else
                                expVchnumber = "-"
                            End If
                            expVchnumber1.Add(expVchnumber)
                        Catch
                        End Try
                    Next
                    Dim nodelist5 As XmlNodeList = nodeMain1.SelectNodes("DSPVCHDRAMT")
                    For Each nodeMain5 As XmlNode In nodelist5
                        Try
                            drAmt = nodeMain5.InnerText
                            ' Every minus sign is dropped from debit amounts, so "-1,250.00" is
                            ' stored as "1,250.00". Credit amounts are kept as received.
                            drAmt = drAmt.Replace("-", "")
                            drAmt1.Add(drAmt)
                        Catch
                        End Try
                    Next
                    Dim nodelist6 As XmlNodeList = nodeMain1.SelectNodes("DSPVCHCRAMT")
                    For Each nodeMain6 As XmlNode In nodelist6
                        Try
                            crAmt = nodeMain6.InnerText
                            crAmt1.Add(crAmt)
                        Catch
                        End Try
                    Next
                    Try
                        Dim nodelist7 As XmlNodeList = nodeMain1.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each nodeMain7 As XmlNode In nodelist7
                            Try
                                If nodeMain7.InnerText <> "" Then
                                    vchLedNarrExplosion = nodeMain7.InnerText
                                Else
                                    vchLedNarrExplosion = "-"
                                End If
                                vchLedNarrExplosion1.Add(vchLedNarrExplosion)
                            Catch

                            End Try
                        Next
                    Catch ex As Exception
                        ' Reached only if SelectNodes itself throws, which adds a single "-" for
                        ' the whole ledger.
                        vchLedNarrExplosion = "-"
                        vchLedNarrExplosion1.Add(vchLedNarrExplosion)
                    End Try

                    ' Adds one grid row per DSPVCHDATE element. Every other list is read with the
                    ' same i. Where a list is shorter, the index read throws and that cell is left
                    ' empty.
                    For i = 0 To nodelist2.Count - 1
                        DGV_LedVch_Summary_2.Rows.Add()
                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(0).Value = dspVchdate1(i)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Puts & back into the shared field so the grid shows the name as it
                            ' was listed. From the second row on, the text no longer contains
                            ' &amp;.
                            Ledger = Ledger.Replace("&amp;", "&")

                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(2).Value = dspLedAccount1(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(3).Value = vchtype1(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(4).Value = expVchnumber1(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(5).Value = drAmt1(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(6).Value = crAmt1(i)
                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Summary_2.Rows(DGV_LedVch_Summary_2.RowCount - 1).Cells(7).Value = vchLedNarrExplosion1(i)
                        Catch ex As Exception

                        End Try

                    Next

                Next

            Catch ex As Exception
                ' A parse or load failure records the ledger in NoRecord_All and moves on to the
                ' next ledger. Rows already added for earlier ledgers stay in the grid.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try

        Next
        GFName = "Ledger_Voucher"
        ' No ledger produced rows. A "No Records Found" sheet is added, and the Ledger recorded in
        ' NoRecord_All is the last one checked.
        If DGV_LedVch_Summary_2.RowCount = 0 Then
            NoRecord_All.Add(Ledger)
            Dim ws3 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SpSheetName = "ExpensesLedgerVouchers"
            Try
                ' The sheet name is looked up by the key "ExpensesLedgerVouchers". If the lookup
                ' or the rename throws, the method returns at once and skips every later step.
                Dim SheetsName As String = GlobalVariable1.ListOfSheetNames(SpSheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetsName
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.Columns("A:A").EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                EndProgressBar()
                LedgerVchSummary_Del = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Return
            End Try

        Else
            Dim ws3 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SpSheetName = "ExpensesLedgerVouchers"
            Try
                ' SheetFileName is kept because the sort further down finds the worksheet by this
                ' name.
                SheetFileName = GlobalVariable1.ListOfSheetNames(SpSheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception

            End Try
            ' Records the new sheet's name in LedgerVchSummary_Del.
            LedgerVchSummary_Del = Globals.ThisAddIn.Application.ActiveSheet.Name

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim i As Integer = 0

            ' Writes row 1 from the grid's column headers, one cell per column starting at A1.
            For i = 0 To DGV_LedVch_Summary_2.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).value = DGV_LedVch_Summary_2.Columns(i).HeaderText.ToString
            Next

            Dim ActSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim omissing = System.Reflection.Missing.Value
            Dim Sheets As Object = ActSheet
            With Sheets
                .Range("A1", omissing).EntireRow.Font.Bold = True
            End With

            ' Copies the grid without headers as tab-separated Unicode text. This overwrites
            ' whatever the clipboard held.
            DGV_LedVch_Summary_2.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary_2.SelectAll()
            Dim objects As DataObject = DGV_LedVch_Summary_2.GetClipboardContent()
            Dim objectString As String = TryCast(objects.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(objectString, TextDataFormat.UnicodeText)

            With Sheets
                ' The paste target runs from A2 to the column letter ConvertToLetter gives for
                ' ColumnCount, on row RowCount + 1. For example, 120 grid rows end on row 121
                ' under the header.
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary_2.ColumnCount) & DGV_LedVch_Summary_2.RowCount + 1, omissing).Select()
            End With
            ' Pastes at the current selection, the block just selected. The clipboard is cleared
            ' right after.
            Sheets.Paste()
            Clipboard.Clear()
            Sheets = Nothing
            releaseObject1(ActSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Any column wider than 80 after autofit is capped at 80 and set to wrap, so long text
            ' grows rows instead of widening columns.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next
        End If
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' Turns on AutoFilter for the region around A1, which is the pasted block with its
            ' header row.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            ' In the pasted order the columns are: A date, B ledger, C account, D type, E voucher
            ' number, F debit, G credit and H narration. The alignments below follow that layout.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        Try
            ' Removes column H, the narration column, so narrations are not kept on the sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
            ' Applies the Comma number style to the debit and credit columns.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        Try
            ' Removes rows whose type cell is blank, which happens when the type list was shorter
            ' than the date list. SpecialCells throws when there are no blank cells, and the Try
            ' absorbs that.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The sort reaches the sheet by SheetFileName. If no worksheet has that name, or the
            ' sort fails, the Catch shows a message, closes the form and exits.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
            ' Sorts by ledger name (B), then by the date (A). Row 1 is treated as a header.
            ' 1048576 is Excel's last row.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show("No records found", "T-CAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End Try
        EndProgressBar()

        Try
            ' Deletes the fallback file used when a reply failed to parse directly.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try

        EndProgressBar()
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception

        End Try
        ' In the pasted order, D:E held the voucher type and number. Removing them leaves the
        ' date, ledger, account, debit and credit columns.
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select()
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)

        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
        ' Column A held the date in the pasted order.
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        EndProgressBar()
        Del_EmpCol()

        Globals.ThisAddIn.Application.ActiveSheet.Columns().AutoFit
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

        LedgerVoucherSummaryClassify()

        ' Taken after LedgerVoucherSummaryClassify has run and used as the last AutoFill row. For
        ' example, 121 used rows fill B2:C121.
        Dim UsedRowsCnt As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").select
            ' The cut columns D:E are inserted before column B. The next two inserts at B then
            ' open two empty columns for the parent and primary-group headers.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfLedgerName"

            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfLedgername"

            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfCorrLedgerName"

            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfCorrLedgerName"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' Exact-match lookups (last argument 0) against the first three columns of
            ' Deleted_ShtName1, rows 2 to LedgersCnt. B takes column 2 and C takes column 3, both
            ' keyed on column A. For example, with LedgersCnt 250 the table is R2C1:R250C3. A
            ' ledger not in the table gives #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & UsedRowsCnt))
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & UsedRowsCnt & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' The formulas are pasted over with their values, so the sheet no longer depends on
            ' the lookup sheet.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' Same lookup as above, keyed on column D, filling the two columns inserted at E.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & UsedRowsCnt))
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & UsedRowsCnt & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns().AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            ' Saved only if every step in this block succeeded. Any failure skips straight past
            ' the save.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Selects the sheet named by LedgerVchSummary and renames it from the
        ' "LedgerVoucherSummary" entry. Screen updating and alerts stay off when the method
        ' returns.
        Globals.ThisAddIn.Application.Sheets(LedgerVchSummary).Select
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("LedgerVoucherSummary")

    End Sub
End Class
