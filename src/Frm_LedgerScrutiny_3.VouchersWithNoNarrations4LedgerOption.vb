' Builds a worksheet that lists the vouchers with no narration for the ledgers checked in
' Chk_SelectLedger1 over the chosen date range, using Tally's XML export. For each ledger the
' procedure sends a Ledger Vouchers export request and reworks the reply so each voucher carries
' exactly one narration element. It then parses the reply into parallel lists and adds a grid row
' for each voucher whose narration reads "-". DGV_LedVch_Summary1 acts as the shared buffer: once
' every ledger is read, it is copied through the clipboard onto a new sheet, which is then
' formatted, filtered and sorted by ledger and date. ExcelDeleteSheet removes the scratch sheet
' that each ledger's pass adds.
Imports System.IO
Imports System.Windows
Imports System.Xml
Imports System.Drawing.Point
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Text.RegularExpressions

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are only ever added to DGV_LedVch_Summary1 here, never cleared, so any rows already in
    ''' the grid are carried into the output sheet together with the new ones.
    ''' </summary>
    Private Sub VouchersWithNoNarrations4LedgerOption()
        Dim Ledger_ As Object
        Dim Response As String = Nothing

        RequestXML = Nothing
        STartProgressBar()

        ' The loop below reads only CheckedItems, so the contents and check marks of
        ' Chk_SelectLedger1 at this point decide which ledgers are exported.
        LoadValidLedger1()
        SelectAll(Chk_SelectLedger1)

        Dim Insert_Sheet1 As Object
        Dim NewSheet As Object
        ' Alerts are off so the sheet deletions in ExcelDeleteSheet run without a prompt. Within
        ' this procedure, ScreenUpdating is set back to True only in the no-response handler.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        For Each Ledger_ In Chk_SelectLedger1.CheckedItems
            ' Ledger is not declared in this procedure, so its value outlives the loop; it is also
            ' rewritten to the unescaped name when grid rows are filled.
            Ledger = Ledger_.ToString
            ' The ledger name is placed inside LEDGERNAME, so "&" is escaped and double quotes are
            ' removed. Each check below runs in turn, so a name holding both gets both handled.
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

                ' The date range is sent as day/month/year with no zero padding: day 5 of month 4
                ' gives "5/4/" followed by the year. The request is stored in RequestXML, and
                ' Response_TallyRequest below is called with no arguments.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST><TYPE>Data</TYPE><ID>Ledger Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES><SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT><LEDGERNAME>" & Ledger & "</LEDGERNAME></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Ledger Vouchers"" ISMODIFY=""Yes""><ADD> SET:ExplodeVNum :""Yes""</ADD><ADD> SET: ExplodeFlag :""No""</ADD><ADD> SET: SVFROMDATE :""" & Dtp_StartDate_Ext.Value.Day & "/" & Dtp_StartDate_Ext.Value.Month & "/" & Dtp_StartDate_Ext.Value.Year & """</ADD><ADD> SET: SVTODATE :""" & Dtp_EndDate_Ext.Value.Day & "/" & Dtp_EndDate_Ext.Value.Month & "/" & Dtp_EndDate_Ext.Value.Year & """</ADD><ADD> SET:ExplodeNarrFlag :""Yes""</ADD></REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"
                Response = Nothing
                ' If Nothing comes back, the Replace below fails into its empty handler and the
                ' Contains test then throws. The outer handler then shows the no-response message
                ' and moves on to the next ledger.
                Response = Response_TallyRequest()
                Try
                    Response = Response.Replace("?", "")
                Catch ex As Exception
                End Try
                ' An empty envelope means the ledger has no vouchers to report, so it is skipped
                ' before any sheet is added. Validation keeps only the outcome for the last ledger
                ' handled.
                If Response.Contains("<ENVELOPE></ENVELOPE>") Then
                    Validation = "Yes"
                    Continue For
                Else
                    Validation = "No"
                End If
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A message box is shown for each ledger that fails this way, and processing
                ' continues with the next one.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("No response received from Tally", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndProgressBar()
                Continue For
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try
            Dim XMLStr1 As String = Nothing
            XMLStr1 = RTxt_XML1.Text
            XMLStr1 = Response
            ' The raw reply goes onto the clipboard here and is cleared from it again before
            ' parsing.
            If Not String.IsNullOrEmpty(XMLStr1) Then Clipboard.SetText(XMLStr1)
            ' A newly added worksheet becomes the active sheet, so the ExcelDeleteSheet call below
            ' removes this sheet, not the user's.
            NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Try
                Try
                    ' Line breaks are flattened to spaces so the tag patterns below can match
                    ' across what were separate lines. The placeholder cleanup depends on exactly
                    ' six spaces remaining between elements.
                    XMLStr1 = XMLStr1.Replace(vbCrLf, " ")
                Catch ex As Exception
                End Try
                Try
                    XMLStr1 = XMLStr1.Replace(vbLf, " ")
                Catch ex As Exception
                End Try
                ' The date loop adds only non-empty dates to xmlDateList, while the row loop
                ' counts every DSPVCHDATE node. Removing the empty ones keeps the two counts
                ' equal.
                If XMLStr1.Contains("<DSPVCHDATE></DSPVCHDATE>") Then
                    XMLStr1 = XMLStr1.Replace("<DSPVCHDATE></DSPVCHDATE>", "")
                End If
                If XMLStr1.Contains("</DSPVCHCRAMT>") Then
                    ' Each voucher gets an empty narration placeholder after its credit amount. A
                    ' voucher that Tally sent without a narration still yields one
                    ' VCHLEDNARREXPLOSION node, and that node is later read as "-".
                    XMLStr1 = XMLStr1.Replace("</DSPVCHCRAMT>", "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>")
                End If
                ' Where a real narration follows the placeholder after exactly six spaces, the
                ' placeholder is taken out again. For example,
                ' "</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>
                ' <VCHLEDNARREXPLOSION>Rent" becomes "</DSPVCHCRAMT>
                ' <VCHLEDNARREXPLOSION>Rent". With any other spacing, both nodes stay and that
                ' voucher contributes two narration entries.
                If XMLStr1.Contains("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>") Then

                    XMLStr1 = XMLStr1.Replace("</DSPVCHCRAMT><VCHLEDNARREXPLOSION></VCHLEDNARREXPLOSION>      <VCHLEDNARREXPLOSION>", "</DSPVCHCRAMT>      <VCHLEDNARREXPLOSION>")
                End If
            Catch ex As Exception
            End Try
            Dim StrReplace As String
            StrReplace = XMLStr1
            Try
                ' Every double quote is dropped from the text that gets parsed, including those in
                ' attribute values and in narrations.
                StrReplace = StrReplace.Replace(Chr(34), "").Trim()
            Catch ex As Exception
            End Try
            Try
                Clipboard.Clear()
            Catch ex As Exception
            End Try
            Try
                Call ExcelDeleteSheet()
            Catch ex As Exception
            End Try
            EndProgressBar()
            ' At this point Ledger still holds the &amp; form, because it is unescaped only when
            ' grid rows are written.
            WINCER_PF.processThread.Show("Extracting " & Ledger & " Transactions...Please wait...")

            ' In Visual Basic, comparing a String to Nothing with = is also true for "", so an
            ' empty reply skips the regex step as well.
            If StrReplace = Nothing Then
                EndProgressBar()
            Else
                Try
                    Dim Text As String = StrReplace
                    ' Encoded line breaks and &quot; entities are removed before parsing. This
                    ' runs only when the string is not Nothing.
                    Dim Regex As New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)

                    Dim replacement As String = ""

                    Dim [Output] As String = Regex.Replace(Text, replacement)
                    StrReplace = [Output]
                Catch ex As Exception
                End Try
            End If
            Try
                ' Character 5 is a control character that XML 1.0 does not allow, and
                ' XmlDocument.Load would reject the text if it were left in.
                StrReplace = StrReplace.Replace(Chr(5), " ")
            Catch ex As Exception
            End Try
            Try
                Dim xmlDoc As New XmlDocument()
                Try
                    ' If direct parsing fails, the text is handed to GetNewXMLFile and the
                    ' document is loaded from test_Db.XML instead. If that load also fails, the
                    ' handler at the end of this block is reached and the ledger adds no rows.
                    xmlDoc.Load(New StringReader(StrReplace))
                Catch ex As Exception
                    GetNewXMLFile(StrReplace)

                    xmlDoc.Load(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End Try
                Try
                    StrReplace = StrReplace.Replace("&amp;", "&")
                Catch ex As Exception
                End Try
                ' The absolute path "/ENVELOPE" selects only the root, so the loop body runs once
                ' per reply. Each voucher field is gathered into its own list, and the nth entry
                ' of each list is treated as belonging to the same voucher.
                Dim xmlNode As XmlNodeList = xmlDoc.DocumentElement.SelectNodes("/ENVELOPE")
                Dim xmlDate As String = Nothing
                ' These lists are declared inside the per-ledger loop, so each ledger starts with
                ' empty lists.
                Dim xmlDateList As New ArrayList
                Dim vch As String = Nothing
                Dim vch_1 As New ArrayList
                Dim Ref As String = Nothing
                Dim Ref_1 As New ArrayList
                Dim JournalNo As String = Nothing
                Dim JournalNo_list As New ArrayList
                Dim DrAmt_list As New ArrayList
                Dim DrAmt As String = Nothing
                Dim CrAmt_list As New ArrayList
                Dim CrAmt As String = Nothing
                Dim NarrList As New ArrayList
                Dim Narr1 As String = Nothing
                For Each xmlNod As XmlNode In xmlNode
                    Dim iColIndex As Integer = 0

                    Dim Element As XmlNodeList = Nothing
                    Dim Element1 As XmlNodeList = Nothing
                    Dim Element5 As XmlNodeList = Nothing
                    Dim Element2 As XmlNodeList = Nothing
                    Element = xmlNod.SelectNodes("DSPVCHDATE")
                    For Each xx As XmlNode In Element
                        Try
                            If Not xx.InnerText = "" Then
                                xmlDate = xx.InnerText
                                ' The date is stored as the text CDate('…'); that wrapper is
                                ' stripped from sheet column A after pasting.
                                xmlDate = "CDate('" & xmlDate & "')"
                                xmlDateList.Add(xmlDate)
                            Else
                                xmlDate = "-"
                            End If

                        Catch ex As Exception
                        End Try
                    Next
                    Element5 = xmlNod.SelectNodes("DSPVCHLEDACCOUNT")
                    For Each xIterationNode As XmlNode In Element5
                        Try
                            ' Unlike the other fields, an empty account name is added as empty
                            ' text, not as "-".
                            vch = xIterationNode.InnerText
                            vch_1.Add(vch)
                        Catch ex As Exception
                        End Try
                    Next
                    Element1 = xmlNod.SelectNodes("DSPVCHTYPE")
                    For Each x4 As XmlNode In Element1
                        Try
                            If Not x4.InnerText = "" Then
                                Ref = x4.InnerText
                            Else
                                Ref = "-"
                            End If

                            Ref_1.Add(Ref)
                        Catch ex As Exception
                        End Try
                    Next
                    Element2 = xmlNod.SelectNodes("DSPEXPLVCHNUMBER")
                    For Each x44 As XmlNode In Element2
                        Try

                            If Not x44.InnerText = "" Then
                                JournalNo = x44.InnerText
                                ' For example, "ABCDEF 42Z" becomes " 42Z" after removing six
                                ' characters, then "42Z" after Trim, then "42" after the last
                                ' character is dropped. Text that is too short makes Remove throw;
                                ' no entry is added, so later numbers move to earlier positions in
                                ' JournalNo_list.
                                JournalNo = JournalNo.Remove(0, 6)
                                JournalNo = JournalNo.Trim
                                JournalNo = JournalNo.Remove(JournalNo.Length - 1)
                            Else
                                JournalNo = "-"
                            End If
                            JournalNo_list.Add(JournalNo)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim Element3 As XmlNodeList = xmlNod.SelectNodes("DSPVCHDRAMT")
                    For Each xIterationNode As XmlNode In Element3
                        Try
                            ' DSPVCHDRAMT values go into CrAmt_list with every hyphen removed, so
                            ' "-2500.00" becomes "2500.00". This list fills grid column 5, which
                            ' is sheet column F.
                            CrAmt = xIterationNode.InnerText
                            CrAmt = CrAmt.Replace("-", "")
                            CrAmt_list.Add(CrAmt)
                        Catch ex As Exception
                        End Try
                    Next
                    Dim Element4 As XmlNodeList = xmlNod.SelectNodes("DSPVCHCRAMT")
                    For Each xIterationNode As XmlNode In Element4
                        Try
                            ' DSPVCHCRAMT values go into DrAmt_list unchanged and fill grid column
                            ' 6, which is sheet column G.
                            DrAmt = xIterationNode.InnerText
                            DrAmt_list.Add(DrAmt)
                        Catch ex As Exception
                        End Try
                    Next
                    Try
                        Dim Element_5 As XmlNodeList = xmlNod.SelectNodes("VCHLEDNARREXPLOSION")
                        For Each x45 As XmlNode In Element_5
                            Try
                                ' The empty placeholder inserted earlier has no inner text and
                                ' becomes "-", the marker the row loop filters on.
                                If Not x45.InnerText = "" Then
                                    Narr1 = x45.InnerText
                                Else
                                    Narr1 = "-"
                                End If
                                NarrList.Add(Narr1)
                            Catch ex As Exception
                            End Try
                        Next
                    Catch ex As Exception
                        ' If the node selection itself throws, a single "-" is recorded for the
                        ' whole reply.
                        Narr1 = "-"
                        NarrList.Add(Narr1)
                    End Try
                    ' The number of DSPVCHDATE nodes drives the loop. If NarrList is shorter,
                    ' NarrList(i) throws, and the remaining vouchers of this ledger are dropped;
                    ' rows already added stay.
                    For iIterationCount As Integer = 0 To Element.Count - 1
                        If Not NarrList(iIterationCount).ToString = "-" Then
                            Continue For
                        End If
                        ' Each cell is set inside its own Try, so an index beyond a shorter list
                        ' leaves only that cell empty.
                        DGV_LedVch_Summary1.Rows.Add()
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(0).Value = xmlDateList(iIterationCount)
                        Catch ex As Exception
                        End Try
                        Try
                            ' This permanently rewrites the Ledger field to the plain name, so
                            ' from the first row onward it no longer holds the &amp; form.
                            Ledger = Ledger.Replace("&amp;", "&")
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(1).Value = Ledger
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(2).Value = vch_1(iIterationCount)

                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(3).Value = Ref_1(iIterationCount)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(4).Value = JournalNo_list(iIterationCount)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(5).Value = CrAmt_list(iIterationCount)
                        Catch ex As Exception
                        End Try

                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(6).Value = DrAmt_list(iIterationCount)
                        Catch ex As Exception
                        End Try
                        Try
                            DGV_LedVch_Summary1.Rows(DGV_LedVch_Summary1.RowCount - 1).Cells(7).Value = NarrList(iIterationCount)
                        Catch ex As Exception
                        End Try

                    Next iIterationCount
                Next
            Catch ex As Exception
                EndProgressBar()
            End Try
        Next
        GFName = "VchWithNoNarration"
        ' With no rows, a sheet reading "No Records Found" is produced and Exit Sub skips the date
        ' cleanup, the sort and the deletion of test_Db.XML. If a step before Exit Sub throws,
        ' control falls through to the formatting below.
        If DGV_LedVch_Summary1.RowCount = 0 Then
            EndProgressBar()
            Try
                NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim SheetName As String = "VchWithNoNarration"
                Try
                    ' SheetFileName is used later to find the sheet to sort; if the rename fails,
                    ' the sheet keeps the name Excel gave it.
                    SheetFileName = ListOfSheetNames(SheetName)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
                Catch ex As Exception
                End Try
                ' The whole sheet is selected, so the Bold setting below applies to every cell in
                ' the selection, not only A1.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").select
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.Selection.Font.Bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Exit Sub
            Catch ex As Exception
            End Try
        Else
            NewSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim SheetName As String = "VchWithNoNarration"
            Try
                SheetFileName = ListOfSheetNames(SheetName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetFileName
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Dim i As Integer
            i = 0
            Dim cols_count4 As Integer
            cols_count4 = DGV_LedVch_Summary1.Columns.Count - 1
            For i = 0 To cols_count4
                ' Excel columns are 1-based, so grid column i goes to sheet column i + 1.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = DGV_LedVch_Summary1.Columns(i).HeaderText.ToString
            Next
            Insert_Sheet1 = Globals.ThisAddIn.Application.ActiveSheet
            Insert_Sheet1.Range("A1").EntireRow.Font.Bold = True

            ' Header text is left out because the headers are already written in row 1. The
            ' UnicodeText form of the grid's clipboard content is tab-separated, so Paste splits
            ' it into cells.
            DGV_LedVch_Summary1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_LedVch_Summary1.SelectAll()


            Dim copy__Data As Object = DGV_LedVch_Summary1.GetClipboardContent().GetData(DataFormats.UnicodeText)
            Dim dataString = TryCast(copy__Data, String)
            Clipboard.SetText(dataString, TextDataFormat.UnicodeText)

            ' For example, with 8 columns and 5 rows the paste range runs from A2 to the eighth
            ' column of row 6.
            Insert_Sheet1.Range("A2:" & ConvertToLetter(DGV_LedVch_Summary1.ColumnCount) & DGV_LedVch_Summary1.RowCount + 1).Select()
            Insert_Sheet1.Paste()
            Clipboard.Clear()
            releaseObject1(Insert_Sheet1)
            Insert_Sheet1 = Nothing
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
            ' Freezing with row 2 selected fixes the panes above it, so the header row stays in
            ' view while scrolling.
            Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Entirerow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Dim Cnt As Object
            ' Any column wider than 80 is capped at 80 and set to wrap text; for example, a width
            ' of 120 becomes 80 with wrapping.
            For Cnt = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Cnt + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, Cnt + 1).entirecolumn.wraptext = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, Cnt + 1).select
            Next
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ''Convert date text into date
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
        ' The three replaces turn CDate('x') into x, which Excel can then read as a date. The last
        ' one removes any ")" still left anywhere in column A.
        Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:= _
        XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
        SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:= _
        XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
        SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="", LookAt:= _
        XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
        SearchFormat:=False, ReplaceFormat:=False)
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            ' The column layout follows grid order: A date, B ledger, C ledger account, D voucher
            ' type, E number, F and G amounts, H narration.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.EntireRow.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try
        FreezeHeaderRow()
        Try

            ' An empty voucher type was stored as "-", so a column D cell is blank only when Ref_1
            ' had no entry for that row. SpecialCells raises an error when there are no blanks,
            ' and the empty handler absorbs it.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Rows are sorted by ledger, then by date, on the sheet named SheetFileName. If the
            ' sort fails, Exit Sub also leaves test_Db.XML in place.
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                .SortFields.Clear()
                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:= _
                    XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:= _
                    XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
            EndProgressBar()
            Exit Sub
        End Try
        EndProgressBar()
        Try
            ' This removes the file written by the fallback parse, if one was needed for any
            ' ledger.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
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
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Deletes the active sheet without Excel's prompt: the scratch sheet added for each ledger
    ''' before its rows are collected in the grid, which the list sheet is built from later.
    ''' </summary>
    Private Sub ExcelDeleteSheet()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ActiveSheet.Delete()
    End Sub
End Class
