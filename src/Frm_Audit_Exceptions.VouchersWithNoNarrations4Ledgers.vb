' For each ledger in Chk_SelectLedger1, asks Tally for that ledger's vouchers, cleans and parses
' the XML reply, and keeps only the vouchers whose ledger narration is empty. Those vouchers go
' into DGV_LedVch_Summary1 as rows. When all ledgers are done, the grid is pasted into a new
' worksheet, formatted, stripped of its date wrappers and sorted by ledger and then by date. The
' form-level fields RequestXML, Ledger, Validation, SheetFileName and NoRecord_All carry state
' between steps and across ledgers. RequestXML is built for a ledger before Response_TallyRequest
' is called, and the grid fills across every ledger before any sheet output happens.
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports System.Math

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles every ledger in one pass, so rows from all ledgers pile up in DGV_LedVch_Summary1
    ''' before the worksheet is built; nothing here clears the grid first.
    ''' </summary>
    Private Sub VouchersWithNoNarrations4Ledgers()
        Dim strResponse As String = Nothing
        ' Cleared so that no request from an earlier run is left over before the loop builds one
        ' per ledger.
        RequestXML = Nothing
        STartProgressBar()
        LoadValidLedger1()
        ' SelectAll is called on the freshly loaded list before CheckedItems is read, so the loop
        ' below works on whatever checked state that leaves.
        SelectAll(Chk_SelectLedger1)
        ' Alerts and screen updates stay off for the whole ledger loop, which adds and deletes a
        ' temporary sheet for each ledger.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        For Each itmChecked In Chk_SelectLedger1.CheckedItems
            Dim st As String
            st = itmChecked.ToString

            ' Ledger is a shared field: it is put into the request XML, shown in column 1 of the
            ' grid and added to NoRecord_All on failure, so it is reset from the list item on
            ' every pass.
            Ledger = st

            ' Each check below runs in turn, so a name with both & and a double quote has its &
            ' escaped and its quote dropped.
            If Ledger.Contains("&") Then
                Try
                    Ledger = Ledger.Replace("&", "&amp;")
                Catch ex As Exception

                End Try
            End If
            If Ledger.Contains(Chr(34)) Then
                Try
                    Ledger = Ledger.Replace(Chr(34), "")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If


            Try
                ' GetLedger Vouchers 
                If Rb_TallyGateway.Checked = True Then
                    ' Asks for the Ledger Vouchers report for one ledger, from 1 April of
                    ' gReMinVal to 31 March of gReMaxVal, with voucher numbers and ledger
                    ' narrations exploded so the reply holds the DSPEXPLVCHNUMBER and
                    ' VCHLEDNARREXPLOSION nodes read below.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :Yes</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    ' Builds the same envelope as the gateway branch, so the choice of radio
                    ' button does not change the request text.
                    RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""01/04/" & gReMinVal & """</ADD><ADD> SET: SVTODATE :""31/03/" & gReMaxVal & """</ADD><ADD> SET:ExplodeNarrFlag :Yes</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                End If

                strResponse = Nothing
                ' Called only after RequestXML has been set for the current ledger in the branches
                ' above.
                strResponse = Response_TallyRequest()
                Try
                    ' Strips every question mark from the reply before any checks or parsing.
                    strResponse = strResponse.Replace("?", "")
                Catch ex As Exception

                End Try
                ' An empty envelope means the ledger has no vouchers in the period, so Validation
                ' is set and the jump skips all parsing and sheet work for this ledger.
                If strResponse.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    GoTo subsequentLedger
                Else
                    Validation = "No"
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                End If
            Catch ex As Exception
                ' A failure while building or fetching shows a message but does not leave the
                ' loop, so the cleaning and parsing steps below still run for this ledger with
                ' whatever strResponse holds.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim strNewXML As String = Nothing
            strNewXML = RTxt_XML1.Text
            ' The text box value read on the line above is replaced at once; the reply from Tally
            ' is what gets cleaned.
            strNewXML = strResponse
            Try
                Clipboard.SetText(strNewXML)
            Catch ex As Exception

            End Try
            ' Worksheets.Add makes the new sheet active, so the ActiveSheet.Delete further down
            ' removes this temporary sheet and not the user's sheet.
            Dim o3 = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Carriage returns and line feeds become single spaces, which fixes the
                    ' whitespace between tags that the six-space match below relies on.
                    strNewXML = strNewXML.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    strNewXML = strNewXML.Replace(Chr(10), " ")
                Catch ex As Exception

                End Try
                ' Removing empty date elements lowers the DSPVCHDATE node count, and that count
                ' sets how many voucher rows the loop further down tries to build.
                If strNewXML.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    strNewXML = strNewXML.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If strNewXML.Contains("</DSPVCHCRAMT>") Then
                    ' Puts an empty narration element after every credit amount, so a voucher that
                    ' Tally sent without a narration still gets exactly one VCHLEDNARREXPLOSION
                    ' node and the narration list keeps in step with the other lists.
                    strNewXML = strNewXML.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where Tally did send a narration right after the credit amount, separated by
                ' exactly six spaces, the empty element added above is taken out again. For
                ' example, "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                ' <VCHLEDNARREXPLOSION>Rent" becomes "</DSPVCHCRAMT>
                ' <VCHLEDNARREXPLOSION>Rent", so that voucher keeps a single narration.
                If strNewXML.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then
                    strNewXML = strNewXML.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try
            strResponse = strNewXML

            Try
                ' Removes every literal double quote from the whole reply and trims it, before the
                ' encoded quotes are handled further down.
                strResponse = strResponse.Replace(Chr(34), "").Trim
            Catch ex As Exception

            End Try
            Try
                ' Empties the clipboard that was filled with the raw reply a few steps earlier.
                Clipboard.Clear()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ActiveSheet.Delete
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

            End Try
            EndProgressBar()

            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a String with Nothing by = is also true for an empty
            ' string, so an empty reply skips the regex step as well.
            If strResponse = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim subjectString = strResponse
                    ' Removes encoded carriage returns, line feeds and &quot; so that cell text
                    ' has no line breaks or quote marks.
                    Dim regexObj As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                    Dim result = regexObj.Replace(subjectString, "")
                    strResponse = result
                Catch ex As Exception

                End Try
            End If
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before the text is loaded as a document.
                strResponse = strResponse.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try
            Try
                Dim doc As XmlDocument

                doc = New XmlDocument()
                Try
                    ' If the cleaned text does not parse, GetNewXMLFile is passed the text, and
                    ' the document is then loaded from test_Db.XML under pfFolderPath; that file
                    ' is deleted near the end only when rows were found.
                    doc.Load(New StringReader(strResponse))
                Catch ex As Exception
                    Call GetNewXMLFile(strResponse)
                    doc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try

                Try
                    strResponse = strResponse.Replace("&amp:", "&")
                Catch ex As Exception

                End Try

                ' Selects the root ENVELOPE, so the loop below normally runs once and reads every
                ' voucher field as a flat run of sibling elements.
                Dim nodes = doc.DocumentElement.SelectNodes("/ENVELOPE")

                ' The seven lists are parallel: index i in each is meant to be the same voucher,
                ' which holds only while each field appears once per voucher in the same order.
                Dim strDspVchDate As String = Nothing
                Dim aryDspVchDate As New ArrayList

                Dim strDspAcct As String = Nothing
                Dim aryDspAcct As New ArrayList

                Dim strVchType As String = Nothing
                Dim aryVchType As New ArrayList

                Dim strVchNumber As String = Nothing
                Dim aryVchNumber As New ArrayList

                Dim strDrAmt As String = Nothing
                Dim aryDrAmt As New ArrayList

                Dim strCrAmt As String = Nothing
                Dim aryCrAmt As New ArrayList

                Dim strNarr As String = Nothing
                Dim aryNarr As New ArrayList

                For Each node As XmlNode In nodes
                    Dim vchNodeCnt1 As Integer = 0
                    Dim vchNodes = node.SelectNodes("DSPVCHDATE")
                    For Each vchNode As XmlNode In vchNodes
                        Try
                            If vchNode.InnerText <> "" Then
                                strDspVchDate = vchNode.InnerText

                                ' The date is stored as the text CDate('...'), and that wrapper is
                                ' stripped from column A after the paste.
                                strDspVchDate = "CDate('" & strDspVchDate & "')"
                                aryDspVchDate.Add(strDspVchDate)
                            Else
                                ' An empty date adds nothing to the list, unlike the other fields,
                                ' which add "-"; empty date elements were already removed above.
                                strDspVchDate = "-"
                            End If
                        Catch ex As Exception

                        End Try

                    Next
                    Dim lnodes = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each lnode As XmlNode In lnodes
                        Try
                            ' Every account node is added, empty ones included, so the account
                            ' list keeps its positions.
                            strDspAcct = lnode.InnerText
                            aryDspAcct.Add(strDspAcct)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim vnodes = node.SelectNodes("DSPVCHTYPE")
                    For Each vnode As XmlNode In vnodes
                        Try
                            If vnode.InnerText <> "" Then
                                strVchType = vnode.InnerText
                            Else
                                strVchType = "-"
                            End If

                            aryVchType.Add(strVchType)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim ovnodes = node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each ovnode As XmlNode In ovnodes
                        Try
                            If ovnode.InnerText <> "" Then
                                strVchNumber = ovnode.InnerText
                                ' Drops the first six characters, trims, then drops the last one,
                                ' so "xxxxxx 42)" becomes "42". A value that ends up too short
                                ' throws, and its raw text is kept instead, so every later voucher
                                ' number keeps its index.
                                strVchNumber = strVchNumber.Remove(0, 6)
                                strVchNumber = strVchNumber.Trim
                                strVchNumber = strVchNumber.Remove(strVchNumber.Length - 1)
                            Else
                                strVchNumber = "-"
                            End If

                            aryVchNumber.Add(strVchNumber)
                        Catch ex As Exception
                            aryVchNumber.Add(ovnode.InnerText)
                        End Try
                    Next

                    Dim fnodes = node.SelectNodes("DSPVCHDRAMT")
                    For Each fnode As XmlNode In fnodes
                        Try
                            strDrAmt = fnode.InnerText
                            ' Minus signs are removed from debit amounts only; credit amounts keep
                            ' their text as sent.
                            strDrAmt = strDrAmt.Replace("-", "")
                            aryDrAmt.Add(strDrAmt)
                        Catch ex As Exception

                        End Try
                    Next
                    Dim cnodes = node.SelectNodes("DSPVCHCRAMT")
                    For Each cnode As XmlNode In cnodes
                        Try
                            strCrAmt = cnode.InnerText
                            aryCrAmt.Add(strCrAmt)
                        Catch ex As Exception

                        End Try
                    Next
                    Try
                        Dim nnodes = node.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each nnode As XmlNode In nnodes
                            Try
                                If nnode.InnerText <> "" Then
                                    strNarr = nnode.InnerText
                                Else
                                    strNarr = "-"
                                End If

                                aryNarr.Add(strNarr)
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception
                        ' If selecting narration nodes fails, a single "-" is added so that index
                        ' 0 still has a value.
                        strNarr = "-"
                        aryNarr.Add(strNarr)
                    End Try

                    ' aryNarr(i) is read outside any inner Try, so if there are fewer narrations
                    ' than date nodes, the exception reaches the outer handler, which adds the
                    ' ledger to NoRecord_All and drops that ledger's remaining rows.
                    For i = 0 To vchNodes.Count - 1
                        Dim DelDesc As String = aryNarr(i).ToString

                        ' Only vouchers whose narration is "-" become rows. That covers empty
                        ' narration elements, including the ones added after each credit amount;
                        ' every other voucher is skipped.
                        If DelDesc = "-" Then
                        Else
                            Continue For
                        End If
                        DGV_LedVch_Summary1.Rows.Add()
                        Try
                            ' Each cell is filled in its own Try, so a missing item in one list
                            ' leaves that cell blank but the row stays.
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(0).Value = aryDspVchDate.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            ' Turns the escaped ampersand back into & for display; Ledger is set
                            ' again from the list item on the next pass, so the request still gets
                            ' the escaped form.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(2).Value = aryDspAcct.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(3).Value = aryVchType.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(4).Value = aryVchNumber.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(5).Value = aryDrAmt.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(6).Value = aryCrAmt.Item(i)
                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(7).Value = aryNarr.Item(i)
                        Catch ex As Exception

                        End Try

                    Next

                Next
            Catch ex As Exception
                ' Any parse or grid failure records the ledger name in NoRecord_All and moves on
                ' to the next ledger.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try
' Target of the jump taken when a ledger returns an empty envelope.
subsequentLedger:
        Next

        ' With no rows from any ledger, a new sheet is made that only says "No Records Found". The
        ' whole sheet is still selected, so the bold setting applies to every cell.
        If DGV_LedVch_Summary1.RowCount = 0 Then
            EndProgressBar()
            Try
                Dim oSheet_New = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Try
                    ' The new sheet's name is "Vch_" followed by the name that ListOfSheetNames
                    ' returns for this report.
                    SheetFileName = ListOfSheetNames("LV_VchWithNoNarration")
                    Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try

        Else
            ' Worksheets.Add activates this sheet, so all the ActiveSheet calls below write to it.
            Dim oSheet_New = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                SheetFileName = ListOfSheetNames("LV_VchWithNoNarration")
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim j As Integer = 0

            ' Row 1 gets the grid's column headers, one per column, in grid order.
            For j = 0 To DGV_LedVch_Summary1.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1) = DGV_LedVch_Summary1.Columns(j).HeaderText.ToString
            Next

            Dim oSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim misValue As Object = System.Reflection.Missing.Value
            With oSheet
                .Range("A1", misValue).EntireRow.Font.Bold = True
                ' The grid is copied without headers as Unicode text and pasted starting at A2.
                ' The paste range ends on row RowCount + 1, so 10 grid rows fill rows 2 to 11
                ' under the header.
                DGV_LedVch_Summary1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                DGV_LedVch_Summary1.SelectAll()
                Dim dataObj As DataObject = DGV_LedVch_Summary1.GetClipboardContent()
                Dim Str As String
                Str = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
                Clipboard.SetText(Str, TextDataFormat.UnicodeText)
                .Range("A2:" & ConvertToLetter(DGV_LedVch_Summary1.ColumnCount) & CStr(DGV_LedVch_Summary1.RowCount + 1), misValue).Select()
                .Paste()
                Clipboard.Clear()
            End With
            releaseObject1(oSheet)
            With Globals.ThisAddIn.Application.ActiveSheet.Tab
                .ColorIndex = 33
            End With
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            With Globals.ThisAddIn.Application.ActiveSheet.UsedRange
                .VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                .HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            'Freeze the header row
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            'Place cursor in cell A1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            'Format heading into bold format, centre align
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            'Autofit columns 
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Dim intj As Object 'to Cycle thru columns
            ' Any used column wider than 80 is capped at 80 and set to wrap its text.
            For intj = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1 'Starts WIth 0
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intj + 1).entirecolumn.select()
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, intj + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, intj + 1).select()
            Next intj

            'Hide Error message
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Removing "CDate('" and then "')" from column A leaves the bare date text; the third
            ' pass then takes out any ")" that is still there.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
            Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
            Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
            Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Try
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                ' Alignment follows the grid order: A date, B ledger, C account, D type, E number,
                ' F debit, G credit, H narration.
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try
            Try
                ' Columns F and G hold the debit and credit amounts from grid cells 5 and 6, so
                ' they get the Comma number style.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.EntireRow.Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception
            End Try
            FreezeHeaderRow()
            Try
                ' Deletes every row whose column D (voucher type) is blank. SpecialCells raises an
                ' error when there are no blank cells, and the Catch absorbs it.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The sort looks up the sheet by SheetFileName. Any error here ends the method
                ' right after EndProgressBar, so the temporary XML file is not deleted and the
                ' steps after the sort do not run.
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                    .SortFields.Clear()
                    ' Sorts by ledger name in column B and then by date in column A, ascending,
                    ' with row 1 kept as the header.
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:= _
                    Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                    Excel.XlSortDataOption.xlSortNormal)
                    .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:= _
                    Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:= _
                    Excel.XlSortDataOption.xlSortNormal)
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception
                EndProgressBar()
                Exit Sub
            End Try
            EndProgressBar()
            Try
                ' Removes the fallback XML file written by GetNewXMLFile, if a failed parse
                ' created one.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            EndProgressBar()
            Try
                ' Column and sheet names go through the Hormonise helpers a second time, after the
                ' sort and the file cleanup.
                HormoniseColName()
                HormoniseWorksheetName()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
            EndProgressBar()

            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        End If
    End Sub
End Class
