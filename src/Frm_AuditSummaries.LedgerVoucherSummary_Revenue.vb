' Builds a revenue ledger-voucher sheet in the active Excel workbook from Tally data. For each
' checked ledger in Chk_RevSelectLedgers, the method sends an Export request for the Ledger
' Vouchers report between the two picked dates and reads the reply from Response_TallyRequest. It
' cleans and parses that reply, then adds one DGV_LedVch_Revenue row per voucher date. After all
' ledgers are done, the grid is pasted into a new Vch_ sheet, which is formatted, filtered,
' cleared of blank-type rows, sorted, given parent and primary-group lookups against the
' Deleted_ShtName1 sheet and a NetAmount column, and saved. Ledgers that fail to parse are added
' to NoRecord_All, and so is every checked ledger when no row was made at all. The method leans on
' form fields shared with other methods, among them Ledger, RequestXML, LedgersCnt and
' LedgerVchSummary.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports System.Xml
Imports System.IO
Imports System.ComponentModel
Imports Microsoft.Win32.TaskScheduler

Imports Mixpanel
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions
Imports WINCER_GRD
Imports WINCER_PF.Connections

Imports VB = Microsoft.VisualBasic
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports WINCER_PF.processThread
Imports System.Globalization.CultureInfo

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

#Region "LedgerVoucherSummary_Revenue"
    ''' <summary>
    ''' Almost every Excel step here acts on ActiveSheet or Selection, so the order of the Add,
    ''' Select and Paste calls decides which sheet and cells each later step touches.
    ''' </summary>
    Private Sub LedgerVoucherSummary_Revenue()
        Dim vXMlData As String = Nothing
        ' This variable is reused. The parse loop resets it for each node, and later it holds the
        ' used-row count of the Vch_ sheet, which bounds the lookup fill-downs.
        Dim vchNum As Integer
        Dim sheetName As Object
        ' This Object serves as the column counter in the loop that caps column widths.
        Dim vchNumRepeat As Object

        ' RequestXML is cleared once, before the loop, and each ledger then overwrites it.
        RequestXML = Nothing
        STartProgressBar()
        LoadValidLedgerRevenue()
        SelectAll(Chk_RevSelectLedgers)
        ' Alerts are off so that the worksheet Delete calls below run without a confirmation
        ' prompt, and screen updating is off while sheets are built.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Each checked ledger gets one request and one parse. Rows for all ledgers pile up in the
        ' same grid, and nothing here clears it first.
        For Each chk In Chk_RevSelectLedgers.CheckedItems
            ' Ledger is a shared field. It is escaped here for the request and unescaped again
            ' when its rows are written.
            Ledger = chk.ToString
            ' The ledger name goes straight into the request XML, so a bare "&" would make the
            ' request malformed. Each check below runs in turn, so every listed character is
            ' handled.
            If Ledger.Contains("&") Then
                Try
                    ' The "&" is escaped before quotes so that the "&" inside "&quot;" is not
                    ' escaped twice. For example, "A & B" becomes "A &amp; B".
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
                    ' Double quotes are escaped in the name. The escape is undone before the name is
                    ' written to the grid.
                    Ledger = Ledger.Replace(Chr(34), "&quot;")
                Catch ex As Exception

                End Try
            Else
                Ledger = Ledger
            End If
            ' Both options build the same envelope. When neither option is checked, RequestXML
            ' keeps its earlier value.
            Try
                If Rb_TallyGateway.Checked = True Then
                    ' "<" and ">" are escaped only in the copy sent. The dates join day, month and
                    ' year with slashes, unpadded, so a single-digit day or month stays one digit.
                    RequestXML = "<ENVELOPE>" & "<HEADER>" &
                                 "<VERSION>1</VERSION>" &
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                 "<TYPE>Data</TYPE>" &
                                 "<ID>Ledger Vouchers</ID>" &
                                 "</HEADER>" &
                                 "<BODY>" &
                                 "<DESC>" &
                                 "<STATICVARIABLES>" &
                                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                  "<LEDGERNAME>" & Ledger.Replace("<", "&lt;").Replace(">", "&gt;") & "</LEDGERNAME>" &
                                 "</STATICVARIABLES>" &
                                 "<TDL>" &
                                  "<TDLMESSAGE>" &
                                "<REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                                "<ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
                                "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                                "<ADD> SET: SVFROMDATE :" & Chr(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</ADD>" &
                                "<ADD> SET: SVTODATE :" & Chr(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</ADD>" &
                                "<ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                                 "</REPORT>" &
                                  "</TDLMESSAGE>" &
                                "</TDL>" &
                                "</DESC>" &
                                "</BODY>" &
                                "</ENVELOPE>"
                ElseIf Rb_Custom.Checked = True Then
                    RequestXML = "<ENVELOPE>" & "<HEADER>" &
                                 "<VERSION>1</VERSION>" &
                                 "<TALLYREQUEST>Export</TALLYREQUEST>" &
                                 "<TYPE>Data</TYPE>" &
                                 "<ID>Ledger Vouchers</ID>" &
                                 "</HEADER>" &
                                 "<BODY>" &
                                 "<DESC>" &
                                 "<STATICVARIABLES>" &
                                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" &
                                  "<LEDGERNAME>" & Ledger.Replace("<", "&lt;").Replace(">", "&gt;") & "</LEDGERNAME>" &
                                 "</STATICVARIABLES>" &
                                 "<TDL>" &
                                  "<TDLMESSAGE>" &
                                "<REPORT NAME=" & Chr(34) & "Ledger Vouchers" & Chr(34) & " ISMODIFY=" & Chr(34) & "Yes" & Chr(34) & ">" &
                                "<ADD> SET:ExplodeVNum :" & Chr(34) & "Yes" & Chr(34) & "</ADD>" &
                                "<ADD> SET: ExplodeFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                                "<ADD> SET: SVFROMDATE :" & Chr(34) & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & Chr(34) & "</ADD>" &
                                "<ADD> SET: SVTODATE :" & Chr(34) & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & Chr(34) & "</ADD>" &
                                "<ADD> SET:ExplodeNarrFlag :" & Chr(34) & "No" & Chr(34) & "</ADD>" &
                                 "</REPORT>" &
                                  "</TDLMESSAGE>" &
                                "</TDL>" &
                                "</DESC>" &
                                "</BODY>" &
                                "</ENVELOPE>"
                End If

                ' vXMlData is cleared first, so a call that throws leaves it Nothing rather than
                ' holding the previous ledger's reply.
                vXMlData = Nothing
                vXMlData = Response_TallyRequest()
                Try
                    ' Every "?" is removed from the reply, including any inside ledger names or
                    ' narrations.
                    vXMlData = vXMlData.Replace("?", "")
                Catch ex As Exception

                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The message is shown, but the loop goes on with this same ledger.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim xMLData As String = Nothing
            xMLData = RTxt_XML1.Text
            xMLData = vXMlData
            If Not String.IsNullOrEmpty(xMLData) Then Clipboard.SetText(xMLData)
            ' Worksheets.Add with the After argument places a new sheet after the active one and
            ' makes it active. The Delete further down removes that same sheet, so each pass
            ' leaves the workbook's sheets as they were.
            sheetName = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' CR and LF become spaces so that the tag patterns below can match across what
                    ' were separate lines.
                    xMLData = xMLData.Replace(vbCr, " ")
                Catch ex As Exception

                End Try
                Try
                    xMLData = xMLData.Replace(vbLf, " ")
                Catch ex As Exception

                End Try


                ' Empty DSPVCHDATE elements are removed so they are not counted as vouchers,
                ' because the number of dates sets how many grid rows are made.
                If xMLData.Contains("<DSPVCHDATE></DSPVCHDATE>") = True Then
                    xMLData = xMLData.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                ' Every DSPVCHCRAMT gets an empty narration after it, so each voucher has a
                ' VCHLEDNARREXPLOSION and the narration list lines up with the dates.
                If xMLData.Contains("</DSPVCHCRAMT>") = True Then
                    xMLData = xMLData.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")

                End If

                ' Where a real narration already follows, the added empty one is dropped. The
                ' match needs exactly six spaces between the tags, which is what a CR LF pair
                ' turned into two spaces plus four spaces of indent would give. Any other spacing
                ' leaves both elements in place.
                If xMLData.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") = True Then
                    xMLData = xMLData.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception

            End Try

            vXMlData = xMLData
            Try
                ' All literal double quotes are removed from the text before it is parsed.
                vXMlData = vXMlData.Replace(Chr(34), "").Trim
            Catch ex As Exception

            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Because alerts are off, this deletes the sheet added above without a prompt.
                Globals.ThisAddIn.Application.ActiveSheet.Delete
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

            End Try
            EndProgressBar()
            ' Ledger is still escaped at this point, so a name containing "&" appears as "&amp;"
            ' in this message.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")
            ' In VB, comparing a String to Nothing with = is also true for "", so an empty reply
            ' takes this branch as well.
            If vXMlData = Nothing Then
                EndProgressBar()
            Else
                'Replce UNicode
                Try
                    Dim x As String = vXMlData
                    ' This removes the encoded CR, LF and CR LF forms and the "&quot;" entity from
                    ' the text.
                    Dim pattern As String = "&#13;&#10;|&#10;|&#13;|&quot;"
                    Dim reggie As New Regex(pattern, RegexOptions.Compiled)
                    Dim result As String = reggie.Replace(x, "")
                    vXMlData = result
                Catch ex As Exception

                End Try
            End If
            Try
                ' Chr(5) is a control character that XML 1.0 does not allow, so it is turned into
                ' a space before the load.
                vXMlData = vXMlData.Replace(Chr(5), " ")
            Catch ex As Exception

            End Try


            Try
                Dim doc As New XmlDocument()
                ' With no resolver set, the load does not fetch external DTDs or entities.
                doc.XmlResolver = Nothing
                Try
                    doc.Load(New StringReader(vXMlData)) 'This is string mode.
                Catch ex As Exception
                    ' On a parse failure GetNewXMLFile is called with the same text and
                    ' test_Db.XML is loaded instead. That file is deleted once it has been
                    ' loaded. If this load fails too, the outer Catch records the ledger in
                    ' NoRecord_All.
                    GetNewXMLFile(vXMlData)
                    Try : doc.Load($"{pfFolderPath}\WINCER\T_CAAT\test_Db.XML")
                    Finally
                        Try : System.IO.File.Delete($"{pfFolderPath}\WINCER\T_CAAT\test_Db.XML") : Catch ex2 As Exception : End Try
                    End Try
                End Try
                Try
                    vXMlData = vXMlData.Replace(Chr(38) & "amp" & Chr(58), Chr(38))
                Catch ex As Exception

                End Try
                ' "/ENVELOPE" is an absolute path, so this returns the root ENVELOPE element. The
                ' fields read below are its direct children, laid out as flat runs of siblings
                ' rather than one element per voucher.
                Dim nodelist As XmlNodeList = doc.DocumentElement.SelectNodes("/ENVELOPE")

                Dim dspvchdate As String = Nothing
                ' These lists are parallel: the i-th entry of each belongs to the i-th voucher.
                ' That is why the loops below store "-" for empty values instead of skipping them.
                ' A fresh set of lists is made for each ledger.
                Dim vchdate As New ArrayList
                Dim dspvchLedAcct As String = Nothing
                Dim ledacct As New ArrayList
                Dim dspvchType As String = Nothing
                Dim vchtype As New ArrayList
                Dim dspvchNumber As String = Nothing
                Dim vchNumber As New ArrayList
                Dim dspvchDrAmt As String = Nothing
                Dim vchDrAmt As New ArrayList
                Dim dspvchCrAmt As String = Nothing
                Dim vchCrAmt As New ArrayList
                Dim dspVchNarr As String = Nothing
                Dim vchNarr As New ArrayList
                For Each node As XmlNode In nodelist
                    vchNum = 0
                    ' Dates get no "-" placeholder, because empty date elements were already
                    ' removed from the text before the load.
                    Dim nodelist_VchDate As XmlNodeList = node.SelectNodes("DSPVCHDATE")
                    For Each node2 As XmlNode In nodelist_VchDate
                        Try
                            dspvchdate = node2.InnerText
                            vchdate.Add(dspvchdate)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodelist_VchLedAcct As XmlNodeList = node.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each node2 As XmlNode In nodelist_VchLedAcct
                        Try
                            dspvchLedAcct = node2.InnerText

                            ledacct.Add(dspvchLedAcct)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodelist_VchType As XmlNodeList = node.SelectNodes("DSPVCHTYPE")
                    For Each node2 As XmlNode In nodelist_VchType
                        Try
                            ' An empty voucher type is stored as "-", which also keeps that row
                            ' safe from the later deletion of rows whose column D is blank.
                            If node2.InnerText <> "" Then
                                dspvchType = node2.InnerText
                            Else dspvchType = "-"
                            End If
                            vchtype.Add(dspvchType)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodelist_VchNumber As XmlNodeList = node.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each node2 As XmlNode In nodelist_VchNumber
                        Try
                            If node2.InnerText <> "" Then
                                dspvchNumber = node2.InnerText
                                ' Drops the first six characters, then cuts the last character of
                                ' the trimmed text. For example, "abcdef1234" gives "1234" and
                                ' then "123". A value too short to cut adds "-", so the list keeps
                                ' its position.
                                dspvchNumber = dspvchNumber.Remove(0, 6)
                                dspvchNumber = dspvchNumber.Trim.Remove(dspvchNumber.Trim.Length - 1)
                            Else dspvchNumber = "-"
                            End If
                            vchNumber.Add(dspvchNumber)
                        Catch ex As Exception
                            ' A value that is too short to cut still adds "-", so this list does
                            ' not shift against the dates.
                            vchNumber.Add("-")

                        End Try
                    Next

                    Dim nodelist_VchDrAmt As XmlNodeList = node.SelectNodes("DSPVCHDRAMT")
                    For Each node2 As XmlNode In nodelist_VchDrAmt
                        Try
                            dspvchDrAmt = node2.InnerText
                            ' Every "-" is removed, so a debit amount keeps only its size:
                            ' "-1500.00" becomes "1500.00". Credit amounts below are kept exactly
                            ' as given.
                            dspvchDrAmt = dspvchDrAmt.Replace("-", "")
                            vchDrAmt.Add(dspvchDrAmt)
                        Catch ex As Exception

                        End Try
                    Next

                    Dim nodelist_VchCrAmt As XmlNodeList = node.SelectNodes("DSPVCHCRAMT")
                    For Each node2 As XmlNode In nodelist_VchCrAmt
                        Try
                            dspvchCrAmt = node2.InnerText
                            vchCrAmt.Add(dspvchCrAmt)
                        Catch ex As Exception

                        End Try
                    Next

                    Try
                        ' The outer Catch adds a single "-" only if the selection itself throws.
                        ' An empty narration element inside the loop is stored as "-".
                        Dim nodelist_VchNarr As XmlNodeList = node.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each node2 As XmlNode In nodelist_VchNarr
                            Try
                                If node2.InnerText <> "" Then
                                    dspVchNarr = node2.InnerText
                                Else dspVchNarr = "-"
                                End If
                                vchNarr.Add(dspVchNarr)
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception
                        dspVchNarr = "-"
                        vchNarr.Add(dspVchNarr)
                    End Try

                    ' One row is added per date node. If another list is shorter than the dates,
                    ' its ArrayList index throws, the Catch swallows the error and that cell stays
                    ' empty.
                    For i As Integer = 0 To nodelist_VchDate.Count - 1
                        ' Cells 0 to 7 take the date, ledger, ledger account, type, number, debit,
                        ' credit and narration. The paste later puts them in sheet columns A to H
                        ' in the same order.
                        DGV_LedVch_Revenue.Rows.Add()
                        Try
                            DGV_LedVch_Revenue.Rows(DGV_LedVch_Revenue.RowCount - 1).Cells(0).Value = vchdate(i)
                        Catch ex As Exception

                        End Try

                        Try
                            ' Undoes the "&amp;" escaping so that the grid, and NoRecord_All
                            ' later, show the name as listed.
                            Ledger = Ledger.Replace("&quot;", Chr(34)).Replace("&amp;", "&")
                            DGV_LedVch_Revenue.Rows(DGV_LedVch_Revenue.RowCount - 1).Cells(1).Value = Ledger

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Revenue.Rows(DGV_LedVch_Revenue.RowCount - 1).Cells(2).Value = ledacct(i)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Revenue.Rows(DGV_LedVch_Revenue.RowCount - 1).Cells(3).Value = vchtype(i)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Revenue.Rows(DGV_LedVch_Revenue.RowCount - 1).Cells(4).Value = vchNumber(i)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Revenue.Rows(DGV_LedVch_Revenue.RowCount - 1).Cells(5).Value = vchDrAmt(i)

                        Catch ex As Exception

                        End Try

                        Try
                            DGV_LedVch_Revenue.Rows(DGV_LedVch_Revenue.RowCount - 1).Cells(6).Value = vchCrAmt(i)

                        Catch ex As Exception

                        End Try
                        Try
                            DGV_LedVch_Revenue.Rows(DGV_LedVch_Revenue.RowCount - 1).Cells(7).Value = vchNarr(i)

                        Catch ex As Exception

                        End Try
                    Next
                Next
            Catch ex As Exception
                ' Any failure from the load to the end of the row loop records this ledger and
                ' moves on to the next one. Rows already added for this ledger stay in the grid.
                NoRecord_All.Add(Ledger)
                EndProgressBar()
            End Try
        Next


        GFName = "Ledger_Voucher_Revenue"

        ' Reached only when no ledger produced a row, so every checked ledger is recorded.
        If DGV_LedVch_Revenue.RowCount = 0 Then
            For Each NoRecItem In Chk_RevSelectLedgers.CheckedItems
                NoRecord_All.Add(NoRecItem.ToString())
            Next
            sheetName = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FName1 As String = "RevenueLedgerVouchers"
            ' If any step here throws, Exit Sub is skipped and the method carries on below with
            ' this sheet.
            Try
                Dim Shtname As String = ListOfSheetNames(FName1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & Shtname
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").EntireColumn.AutoFit
                Globals.ThisAddIn.Application.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                EndProgressBar()
                LedgerVchSummary_Del = (Globals.ThisAddIn.Application.ActiveSheet.Name)
                ' Leaving here skips everything below, including the final rename of the summary
                ' sheet.
                Exit Sub
            Catch ex As Exception

            End Try
        Else
            sheetName = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim FName1 As String = "RevenueLedgerVouchers"
            Try
                SheetFileName = ListOfSheetNames(FName1)
                Globals.ThisAddIn.Application.ActiveSheet.name = "Vch_" & SheetFileName
            Catch ex As Exception

            End Try
            ' Both branches keep the new sheet's name in LedgerVchSummary_Del.
            LedgerVchSummary_Del = (Globals.ThisAddIn.Application.ActiveSheet.Name)

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Dim myColcount As Integer = 0
            ' Row 1 gets each grid column's header text, one sheet column per grid column.
            For i As Integer = 0 To DGV_LedVch_Revenue.Columns.Count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, myColcount + 1) = DGV_LedVch_Revenue.Columns(myColcount).HeaderText.ToString
                myColcount += 1
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").EntireRow.Font.Bold = True
            ' The grid body is copied through the clipboard as tab-separated Unicode text without
            ' headers, so it lands from A2 down.
            DGV_LedVch_Revenue.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Revenue.SelectAll()
            Dim dataObj As DataObject = DGV_LedVch_Revenue.GetClipboardContent()
            Dim clipboard_text As String = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(clipboard_text, TextDataFormat.UnicodeText)
            ' The paste target spans the grid's column count and ends at row RowCount + 1. For
            ' example, 120 grid rows end at sheet row 121.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:" & ConvertToLetter(DGV_LedVch_Revenue.ColumnCount) & DGV_LedVch_Revenue.RowCount + 1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Paste()
            Clipboard.Clear()
            releaseObject1(Globals.ThisAddIn.Application.ActiveSheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


            ' Each used column wider than 80 is capped at 80 and has text wrap turned on. Narrower
            ' columns keep their autofit width.
            For vchNumRepeat = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.COUNT - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, vchNumRepeat + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, vchNumRepeat + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, vchNumRepeat + 1).select
            Next
        End If
        ' ShtArrangement receives the active sheet's name on every path that reaches this line.
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception

        End Try


        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter applied at A1 covers the current region around that cell.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        ' The alignments set here are A right, B:C left, D:F right and G left.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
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
            ' Column H holds grid cell 7, the narration, so this step removes the narration column
            ' from the sheet.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
            ' Columns F and G hold the debit and credit amounts from grid cells 5 and 6.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        Try
            ' Rows with a blank in column D, the voucher type, are removed. SpecialCells throws
            ' when there is no blank cell, and the Catch absorbs that.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Any failure in this block shows "No records found" and closes the form. The sort
            ' works on the active sheet, the Vch_ sheet made above.
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Clear()
            ' The sheet is sorted by column B, the ledger name, then by column A, the date, both
            ' ascending, with row 1 kept as the header.
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveSheet.Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveSheet.Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlTopToBottom
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("No records found", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End Try
        EndProgressBar()

        Try
            ' Removes the fallback file, should one still be there.
            If System.IO.File.Exists($"{pfFolderPath}\WINCER\T_CAAT\test_Db.XML") Then
                System.IO.File.Delete($"{pfFolderPath}\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try

        EndProgressBar()

        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").HorizontalAlignment = XlHAlign.xlHAlignLeft
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        EndProgressBar()
        Del_EmpCol()

        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        ' The column positions used below are the ones in place after this call.
        LedgerVoucherSummaryClassify()

        ' This row count includes the header and is taken before the column moves, which do not
        ' change it. It bounds the two lookup fill-downs.
        vchNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").Select
            ' Cutting D:E and inserting it at B moves those two columns to B and C, shifting the
            ' old B and C two columns to the right.
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Try
                ' A sheet whose A1 reads "No Records Found" stops here, without the lookups, the
                ' save or the summary rename.
                If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then
                    Exit Sub
                End If
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
            ' Two inserts at B leave B and C empty, and each insert pushes the rest of the columns
            ' right by one.
            Globals.ThisAddIn.Application.Selection.Insert(XlDirection.xlToRight, XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(XlDirection.xlToRight, XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfLedgername"

            ' Two more empty columns are inserted at E. The lookups there key on column D of the
            ' same row: RC[-1] from E and RC[-2] from F.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select
            Globals.ThisAddIn.Application.Selection.Insert(XlDirection.xlToRight, XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(XlDirection.xlToRight, XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "ParentOfCorrLedgerName"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroupOfCorrLedgerName"

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            ' The lookup key is column A of the same row: RC[-1] from B and RC[-2] from C. The
            ' table is rows 2 to LedgersCnt, columns 1 to 3 of Deleted_ShtName1, so LedgersCnt =
            ' 50 gives A2:C50. Column 2 of the table gives the parent and column 3 the primary
            ' group, with exact match only.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Try
                ' AutoFill copies the formula pair down to row vchNum. If the fill throws, the
                ' Catch lets the value paste below still run.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & vchNum & ""))
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C" & vchNum & "").Select()
            ' Pasting values over the copy replaces the formulas with their results, so the sheet
            ' no longer refers to Deleted_ShtName1. A name that was not found stays as #N/A.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False _
                , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F2").Select()
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & vchNum & ""))
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & vchNum & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False _
                , Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
            ' Column G shows whole numbers, so 12.6 displays as 13.
            Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

            Try
                ' LastRow is counted after the column inserts, so it still includes the header
                ' row.
                Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.Columns("J:J").Select
                Globals.ThisAddIn.Application.Selection.Insert(XlDirection.xlToRight, XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & LastRow & ""))
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2:J" & LastRow & "").Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False _
                    , Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Catch ex As Exception
                ' An error here is shown, and the enclosing block then goes on to the save.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' Saves the workbook only when every step above succeeds. An error anywhere in the
            ' block skips the save and is shown.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The method ends by selecting the sheet named in LedgerVchSummary and renaming it to the
        ' name ListOfSheetNames returns for "LedgerVoucherSummary". This step also runs after a
        ' caught error in the block above, but not after the earlier Exit Sub paths.
        Globals.ThisAddIn.Application.Sheets(LedgerVchSummary).Select()
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("LedgerVoucherSummary")
    End Sub
#End Region

End Class
