' Handles the OK button of the columnar journal register. It asks Tally, through
' Response_TallyRequest, for the Journal Vouchers export, limited to a date range when the custom
' option is chosen, and turns each ledger entry of each voucher into a row of DGV_Display. The
' grid is then copied through the clipboard into a new worksheet placed after the active one,
' which is formatted, stripped of some columns and handed to the HormoniseColName,
' HormoniseWorksheetName and JournalRegister_Columnar helpers. Unless TCAAT_Rerun_Status is "Yes",
' the run is recorded through the ALg and ActivityLog globals and TCAAT_AddTo_Table. Excel alerts
' and screen updating are switched off first, and every Exit Sub and both final branches switch
' them back on.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_JournalRegisterColumnar
    Inherits System.Windows.Forms.Form

    'Journal Register
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Both settings stay off until one of the exits below sets them back to True. The date
        ' check returns before STartProgressBar runs, so it is the only exit that needs no
        ' EndProgressBar.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Only the date parts are compared. The check runs only for the custom option, the one
        ' that sends dates.
        If Rb_Custom.Checked AndAlso Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Check the Start and End Period dates.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Exit Sub
        End If

        STartProgressBar()

        Dim ExcludeData As String = Nothing
        RequestXML = Nothing
        Try

            If Rb_TallyGateway.Checked Then

                ' Gateway request: it carries no SVFROMDATE or SVTODATE, so no period is sent.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" & _
                "<TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES>" & _
                "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT></STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes"">" & _
                "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

            ElseIf Rb_Custom.Checked Then

                ' Each date is built as day/month/year with no zero padding, e.g. 5 March 2024
                ' becomes "5/3/2024". If neither option is checked, RequestXML stays Nothing.
                RequestXML = "<ENVELOPE><HEADER><VERSION>1</VERSION><TALLYREQUEST>Export</TALLYREQUEST>" & _
                 "<TYPE>Data</TYPE><ID>Journal Vouchers</ID></HEADER><BODY><DESC><STATICVARIABLES>" & _
                 "<SVEXPORTFORMAT>$$SysName:XML</SVEXPORTFORMAT>" & _
                 "<SVFROMDATE TYPE=""Date"">" & Dtp_StartDate.Value.Day & "/" & Dtp_StartDate.Value.Month & "/" & Dtp_StartDate.Value.Year & "</SVFROMDATE>" & _
                 "<SVTODATE TYPE=""Date"">" & Dtp_EndDate.Value.Day & "/" & Dtp_EndDate.Value.Month & "/" & Dtp_EndDate.Value.Year & "</SVTODATE>" & _
                 "</STATICVARIABLES><TDL><TDLMESSAGE><REPORT NAME=""Journal Vouchers"" ISMODIFY=""Yes"">" & _
                 "</REPORT></TDLMESSAGE></TDL></DESC></BODY></ENVELOPE>"

            End If
            ' The request text is kept in gReSecFld, which is copied into ALgReSecFld when the
            ' activity log entry is built further down.
            gReSecFld = RequestXML
            ExcludeData = Nothing
            ' Any exception from the request lands in the outer Catch, which ends the progress
            ' bar, restores Excel and reports a Tally connection error.
            ExcludeData = Response_TallyRequest()
            Try
                ' If the reply is Nothing, Replace throws and the Catch swallows it, so a Nothing
                ' reply passes through unchanged to the check after this block.
                ExcludeData = ExcludeData.Replace("?", "")
            Catch ex As Exception

            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
        Catch ex As Exception

            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Error in Tally Connection: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            ' HttpReplace runs a second time here, outside the request block. Any failure is
            ' ignored in both places.
            HttpReplace()
        Catch ex As Exception

        End Try

        ' In VB, comparing a String with "= Nothing" is also true for "". An empty reply therefore
        ' ends here quietly, with no message, and the form stays open.
        If ExcludeData = Nothing Then

            EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else

            Try
                Dim input As String = ExcludeData
                ' Encoded line breaks and &quot; are removed before parsing with nothing put in
                ' their place, so text split across lines in a narration is joined directly.
                Dim regex As Regex = New Regex("&#13;&#10;|&#10;|&#13;|&quot;", RegexOptions.Compiled)
                ' For example, "Paid&#13;&#10;rent" becomes "Paidrent".
                Dim result As String = regex.Replace(input, "")
                ExcludeData = result
            Catch ex As Exception

            End Try

            Try
                Dim xmlFile As New Xml.XmlDocument
                Try
                    ' When the text does not parse as XML, GetNewXMLFile(ExcludeData) is called
                    ' and test_Db.XML is loaded instead. That file is deleted only after the sheet
                    ' is built. If the second load also fails, the outer Catch shows the message
                    ' and leaves.
                    xmlFile.Load(New StringReader(ExcludeData))
                Catch ex As Exception

                    GetNewXMLFile(ExcludeData)
                    xmlFile.Load(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")

                End Try
                ' The absolute path picks only VOUCHER elements under
                ' ENVELOPE/BODY/DATA/TALLYMESSAGE. Other kinds of message are ignored.
                Dim XmlTaxBody As Xml.XmlNodeList = xmlFile.DocumentElement.SelectNodes("/ENVELOPE/BODY/DATA/TALLYMESSAGE/VOUCHER")
                For Each xmlnode As Xml.XmlNode In XmlTaxBody

                    Dim VoucherDate As String = Nothing
                    Dim VoucherTypeName As String = Nothing
                    Dim VoucherNumber As String = Nothing
                    Dim VDate As String = Nothing
                    Dim PartyLedgerName As String = Nothing
                    Dim Narration As String = Nothing

                    ' Each field is read on its own. A missing element makes SelectSingleNode
                    ' return Nothing, so .InnerText throws; the Catch keeps the field at Nothing
                    ' and the cell stays blank.
                    Try
                        VoucherDate = xmlnode.SelectSingleNode("DATE").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VoucherTypeName = xmlnode.SelectSingleNode("VOUCHERTYPENAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        VoucherNumber = xmlnode.SelectSingleNode("VOUCHERNUMBER").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        PartyLedgerName = xmlnode.SelectSingleNode("PARTYLEDGERNAME").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        Narration = xmlnode.SelectSingleNode("NARRATION").InnerText
                    Catch ex As Exception

                    End Try
                    Try
                        ' A missing or empty DATE leaves VDate as Nothing.
                        If VoucherDate IsNot Nothing AndAlso VoucherDate.Length >= 8 Then

                            ' DATE is read as yyyymmdd. For example, "20240315" gives
                            ' CDate("15/03/2024"), and then VDate = "15 " & getMonthName("03") & "
                            ' 2024". The CDate value is overwritten on the next line, and if CDate
                            ' throws, the Catch builds the same text, so VDate depends only on the
                            ' three substrings.
                            VDate = CDate(VoucherDate.Substring(6, 2) & "/" & VoucherDate.Substring(4, 2) & "/" & VoucherDate.Substring(0, 4))
                            VDate = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)

                        End If
                    Catch ex As Exception

                        ' A DATE shorter than eight characters never reaches this block; it leaves the
                        ' date cell empty.
                        VDate = VoucherDate.Substring(6, 2) & " " & getMonthName(VoucherDate.Substring(4, 2)) & " " & VoucherDate.Substring(0, 4)
                    End Try

                    ' Grid columns: 0 date, 1 ledger, 2 voucher type, 3 voucher number, 4 amounts
                    ' containing "-", 5 other amounts, 6 party ledger, 7 narration. Only a
                    ' voucher's first row gets the narration.
                    DGV_Display.Rows.Add()
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyLedgerName
                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(7).Value = Narration


                    Dim xmlJvBodyList As Xml.XmlNodeList = xmlnode.SelectNodes("ALLLEDGERENTRIES.LIST")
                    ' countMsg separates the first ledger entry, which fills the row just added,
                    ' from later entries. Each later entry gets a new row that repeats date, type,
                    ' number and party. A voucher with no ALLLEDGERENTRIES.LIST keeps one row with
                    ' no ledger or amount.
                    Dim countMsg As Integer = 0
                    For Each xmlnode1 As Xml.XmlNode In xmlJvBodyList
                        If countMsg = 0 Then
                            Dim LedgerName As String = ""
                            Dim Amount1 As String = ""
                            ' If LEDGERNAME is missing, both values stay "". If only AMOUNT is
                            ' missing, the ledger is kept, and the empty amount ends up in column
                            ' 5.
                            Try
                                LedgerName = xmlnode1.SelectSingleNode("LEDGERNAME").InnerText
                                Amount1 = xmlnode1.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName

                            ' The column is chosen by sign text alone: any "-" anywhere sends the
                            ' amount to column 4, and everything else goes to column 5.
                            If Amount1.Contains("-") Then
                                If Amount1.Contains("=") Then
                                    ' Only the text between the first "=" and any second "=" is
                                    ' kept. For example, "-100 = -₹ 2500.00" gives arr(1) " -₹
                                    ' 2500.00", which becomes " 2500.00". The cleanup loop below
                                    ' removes the leftover space.
                                    Dim arr As String() = Amount1.Split("=")
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")

                                Else
                                    ' For example, "-1250.00" becomes "1250.00".
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amount1.Replace("-", "")

                                End If

                            Else
                                If Amount1.Contains("=") Then
                                    Dim arr As String() = Amount1.Split("=")

                                    ' The removed text here includes the leading space. For
                                    ' example, "100 = ₹ 2500.00" gives " ₹ 2500.00", which becomes
                                    ' "2500.00".
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")

                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amount1
                                End If
                            End If

                        Else
                            ' A later ledger entry of the same voucher. The narration cell is left
                            ' empty on this row.
                            DGV_Display.Rows.Add()
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(0).Value = VDate
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(2).Value = VoucherTypeName
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(3).Value = VoucherNumber
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(6).Value = PartyLedgerName
                            Dim LedgerName1 As String = ""
                            Dim Amount11 As String = ""
                            Try
                                LedgerName1 = xmlnode1.SelectSingleNode("LEDGERNAME").InnerText
                                Amount11 = xmlnode1.SelectSingleNode("AMOUNT").InnerText
                            Catch ex As Exception

                            End Try
                            DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(1).Value = LedgerName1

                            If Amount11.Contains("-") Then
                                If Amount11.Contains("=") Then
                                    Dim arr As String() = Amount11.Split("=")

                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = arr(1).Replace("-₹ ", "")

                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(4).Value = Amount11.Replace("-", "")

                                End If

                            Else
                                If Amount11.Contains("=") Then
                                    Dim arr As String() = Amount11.Split("=")

                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = arr(1).Replace(" ₹ ", "")

                                Else
                                    DGV_Display.Rows(DGV_Display.RowCount - 1).Cells(5).Value = Amount11
                                End If
                            End If

                        End If
                        countMsg += 1

                    Next
                Next
            Catch ex As Exception

                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End Try

            Try
                ' Cleanup pass over every grid row. Columns 4 and 5 keep only digits and periods,
                ' e.g. " 1,234.50" becomes "1234.50". Any failure here leaves the remaining cells
                ' as they were.
                For i As Integer = 0 To DGV_Display.Rows.Count - 1

                    If DGV_Display.Rows(i).Cells(4).Value IsNot Nothing Then

                        DGV_Display.Rows(i).Cells(4).Value = DGV_Display.Rows(i).Cells(4).Value.ToString().Replace("-", "")

                        Dim ItemAmount01 As String = DGV_Display.Rows(i).Cells(4).Value

                        ' "<> Nothing" is false for "" as well, so empty cells skip the scan and
                        ' are written back as "".
                        If ItemAmount01 <> Nothing Then

                            ' For Each walks the string as it was at the start. Replace removes
                            ' every copy of a rejected character at once, so later copies of it do
                            ' nothing.
                            For Each c As Char In ItemAmount01
                                Select Case c
                                    Case "."c ' if c is a period '
                                    Case "0"c To "9"c
                                    Case Else
                                        ' is not a decimal digit '
                                        ItemAmount01 = ItemAmount01.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(4).Value = ItemAmount01
                    End If

                    If DGV_Display.Rows(i).Cells(5).Value IsNot Nothing Then

                        Dim ItemAmount As String = DGV_Display.Rows(i).Cells(5).Value

                        If ItemAmount <> Nothing Then

                            For Each c As Char In ItemAmount
                                Select Case c
                                    Case "."c ' if c is a period '
                                    Case "0"c To "9"c
                                    Case Else
                                        ' is not a decimal digit '
                                        ItemAmount = ItemAmount.Replace(c, String.Empty)
                                End Select
                            Next
                        End If
                        DGV_Display.Rows(i).Cells(5).Value = ItemAmount
                    End If
                Next

            Catch ex As Exception

            End Try

            DGV_Display.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DGV_Display.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            ' GFName is the key passed to ListOfSheetNames for the new sheet's name, and it is
            ' also logged as ALgReActualFuncName.
            GFName = "JournalRegister_Columnar"
            Try
                ' When the status is "Yes", no log entry is added. Otherwise the globals below are
                ' filled and then TCAAT_AddTo_Table(1) is called.
                If TCAAT_Rerun_Status = "Yes" Then

                Else
                    Try
                        GetCompanyName()

                    Catch ex As Exception

                    End Try
                    ALgReActualFuncName = GFName

                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ' With no active workbook or sheet, these lookups throw, and each variable
                        ' keeps whatever value it already held.
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try

                    Try

                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try

                    ALgReintFld = "Journal - Columnar"

                    TCAAT_AddTo_Table(1)

                End If

            Catch ex As Exception

            End Try
            ' With no rows, the progress bar ends and the message shows. The form then closes
            ' before Excel's settings are restored.
            If DGV_Display.RowCount = 0 Then

                EndProgressBar()
                MessageBox.Show("No Records meet the Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Me.Close()

                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Else
                ' Worksheets.Add takes (Before, After). Before is omitted, so the new sheet goes
                ' right after the active one and becomes active. Every later ActiveSheet call
                ' refers to it.
                Dim ActWorksheet As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
                Dim ShtFuncName As String = GFName
                Try
                    ' If the rename fails, the sheet keeps Excel's default name. Sht2Delete
                    ' records whichever name the sheet ends up with.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames(ShtFuncName)
                Catch

                End Try
                Sht2Delete = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' Row 1 gets every grid column header, in grid order, so sheet column k+1 matches
                ' grid column k.
                For k As Integer = 0 To DGV_Display.Columns.Count - 1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, k + 1) = DGV_Display.Columns(k).HeaderText.ToString()
                Next

                Dim xlWorkSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim misValue As Object = System.Reflection.Missing.Value
                With xlWorkSheet
                    .Range("A1", misValue).EntireRow.Font.Bold = True

                    'Copy the DataGridView to the clipboard and select cell A1
                    DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
                    DGV_Display.SelectAll()

                    'Paste to Excel
                    Dim clipText As String = TryCast(DGV_Display.GetClipboardContent().GetData(DataFormats.UnicodeText), String)
                    ' The grid's Unicode text, tab-separated by column, is placed on the clipboard
                    ' so that the Paste below fills the selected block.
                    Clipboard.SetText(clipText, TextDataFormat.UnicodeText)

                    ' The block starts at A2 and has one row per grid row. For example, 10 grid
                    ' rows fill sheet rows 2 to 11.
                    .Range("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & DGV_Display.RowCount + 1, misValue).Select()

                    .Paste()

                    ' The clipboard is cleared so the grid text does not stay on it after the
                    ' paste.
                    Clipboard.Clear()
                End With

                releaseObject1(xlWorkSheet)

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, which is
                ' the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' After autofit, any column wider than 80 is capped at 80 and set to wrap, so long
                ' ledger names or narrations grow downward.
                For i = 0 To (Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1)
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                    If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                        Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
                Next

                Try
                    ' Sheet columns E and F hold grid columns 4 and 5, the two amount columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try

                FreezeHeaderRow()

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Try
                    ' Columns A, D, E and F are right-aligned here, which overrides the left
                    ' alignment given to column A earlier.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception

                End Try


                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select

                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' Only the first 15 columns are scanned, right to left. Deleting column k
                    ' shifts only the columns to its right, which were already checked, so the
                    ' columns still to check keep their indexes. A column is removed only if its
                    ' header is exactly one of these four names.
                    For k = 15 To 1 Step -1
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "PrimaryGroup" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "Parent" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "Narration" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, k).Value = "PartyName" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Columns(k).Select
                            Globals.ThisAddIn.Application.Selection.Delete
                        End If
                    Next

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.Cells(1, 1).select()

                EndProgressBar()

                Try
                    ' The temporary XML file is deleted only on this path. Every other exit leaves
                    ' it in place.
                    If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                        File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on the selected A1 acts on the header row of the data just
                    ' pasted.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' This runs after the column and sheet names have been harmonised. Its failure
                    ' is ignored, like that of the two calls above.
                    JournalRegister_Columnar()
                Catch ex As Exception

                End Try

                Try
                    ' And, unlike AndAlso, reads all five cells. If A2 to E2 are all empty after
                    ' the helpers above, the whole sheet is cleared and left with only "No Records
                    ' Found".
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"

                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' The form closes first, and Excel's alerts and screen updating are restored after
                ' it.
                Me.Close()

                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End If
        End If

    End Sub

End Class
