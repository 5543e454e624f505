' Reads a company's statutory and financial-year settings from the StatCompanyOperations table
' through an ODBC data source and lays them out on a temporary worksheet in the active workbook.
' It then takes the current year's begin date from that sheet to fill the form's start-date
' pickers and text boxes. GettingActiveFinYearStart does all of this in one pass: it connects,
' queries into an ADO recordset and feeds the recordset to an Excel QueryTable. It then relabels
' and transposes the result so that each field becomes a row, and reads one cell back through the
' clipboard. Excel alerts and screen updating are switched off at the start, and the early exits
' after a failed connection, query or refresh end the progress bar and turn them back on. On the
' normal path the worksheet is deleted again once the date has been read.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.Management
Imports WINCER_GRD
Imports WINCER_Tab.CustomTabControl
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs an active workbook, because a sheet is added to it. The year start comes from cell
    ''' B46, which holds the 46th field of ParaValues only because of the transpose further down. A
    ''' result of an empty or unparsable date leaves the form's date controls as they were.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim ParaValues As String = Nothing
            Dim TableName As String = Nothing
            ' The position of each field here fixes its column in the result, and after the
            ' transpose its row. The header labels written below, the right-aligned row ranges and
            ' the B46 read all depend on that position. Adding, removing or reordering a field
            ' means updating all of them. There are 57 fields, and _ThisYearBeg is the 46th.
            ParaValues = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            TableName = "StatCompanyOperations"
            Dim ee As Excel.QueryTable
            Dim cConn = Nothing
            Dim rs As Object = Nothing
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN is picked to
            ' match, because an ODBC driver must have the same bitness as the process that loads
            ' it. A failed open ends the progress bar, restores the Excel settings and returns
            ' before the workbook is touched.
            If IntPtr.Size = 4 Then
                Try
                    cConn = CreateObject("ADODB.Connection")
                    cConn.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try
                    cConn = CreateObject("ADODB.Connection")
                    cConn.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            End If
            Try
                ' The HttpReplace calls here and after the query have their exceptions swallowed,
                ' so a failure in them never stops the import.
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim f As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' These are ADO constants: CursorLocation 3 is adUseClient, and Open's 1 and 3 are
                ' adOpenKeyset and adLockOptimistic. With a client-side cursor, the rows are
                ' fetched into the recordset before the QueryTable reads them.
                rs.CursorLocation = 3
                rs.Open("Select " & ParaValues & " from  " & TableName & " ", cConn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' A failed query closes the connection and exits before any worksheet exists, so
                ' nothing needs to be removed.
                cConn.Close()
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' The added sheet becomes the active sheet, and every later ActiveSheet, Selection and
            ' Cells reference relies on that. Nothing between here and the final delete may
            ' activate another sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Dim TempSheetName As String = "StartYear"
            Try
                ' Renaming fails if a sheet called StartYear already exists. The fallback appends
                ' the current millisecond, 0 to 999, giving for example StartYear_417.
                ' TempSheetName keeps the name actually used so that both delete calls find the
                ' sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                TempSheetName = "StartYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The query table takes the open recordset as its source and writes it from A1 of the
            ' new sheet. Refresh runs before the recordset and connection are closed because it
            ' reads rows through them. If it fails, they are closed and the new sheet is deleted.
            Try
                ee = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(rs, Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                cDs = New DataSet
                ee.Refresh()
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Finally
                rs.Close()
                cConn.Close()
                cConn = Nothing
            End Try

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim xlWs As Object = Globals.ThisAddIn.Application.ActiveSheet
                ' Starting from A1, this selects the header row rightward to its last contiguous
                ' filled cell. It strips "$" from field names the query left unaliased, such as
                ' $Name.
                xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Labels are written by position: column k gets the label of the k-th field in
                ' ParaValues. After the transpose, these labels become the row labels in column A.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Books From"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Company Name"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Address"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "EMail"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "State Name"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "PIN"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Phone No"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "Country"

                Globals.ThisAddIn.Application.Cells(1, 12).value = "VAT Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "CST Paymentt Period"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 15).value = "TDS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 16).value = "TCS Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 17).value = "Provident Fund  Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 18).value = "Prof. Tax Payment Period"
                Globals.ThisAddIn.Application.Cells(1, 19).value = "ESI Payment Period"

                Globals.ThisAddIn.Application.Cells(1, 20).value = "Service Tax Reg. No."
                Globals.ThisAddIn.Application.Cells(1, 21).value = "Service Tax Assessee Code"
                Globals.ThisAddIn.Application.Cells(1, 22).value = "Service Tax Entity Type"
                Globals.ThisAddIn.Application.Cells(1, 23).value = "Service Tax Major Service"
                Globals.ThisAddIn.Application.Cells(1, 24).value = "Service Tax Division Code"
                Globals.ThisAddIn.Application.Cells(1, 25).value = "Service Tax Division Name"
                Globals.ThisAddIn.Application.Cells(1, 26).value = "Service Tax Range Code"
                Globals.ThisAddIn.Application.Cells(1, 27).value = "Service Tax Range Name"
                Globals.ThisAddIn.Application.Cells(1, 28).value = "Service Tax Commrt. Code"
                Globals.ThisAddIn.Application.Cells(1, 29).value = "Service Tax Commrt. Name"
                Globals.ThisAddIn.Application.Cells(1, 30).value = "Service Tax Premises Code No."
                Globals.ThisAddIn.Application.Cells(1, 31).value = "VAT Dealer Type"
                Globals.ThisAddIn.Application.Cells(1, 32).value = "Connect Name"
                Globals.ThisAddIn.Application.Cells(1, 33).value = "Mobile Numbers"
                Globals.ThisAddIn.Application.Cells(1, 34).value = "Company Number in Tally"
                Globals.ThisAddIn.Application.Cells(1, 35).value = "Statutory Version of Tally"
                Globals.ThisAddIn.Application.Cells(1, 36).value = "VAT Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 37).value = "CST Paymentt Due Date"
                Globals.ThisAddIn.Application.Cells(1, 38).value = "ST Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 39).value = "TDS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 40).value = "TCS Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 41).value = "PF Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 42).value = "Prof. Tax Payment Due Date"
                Globals.ThisAddIn.Application.Cells(1, 43).value = "ESI Payment Due Date"

                Globals.ThisAddIn.Application.Cells(1, 44).value = "User Account Ids"
                Globals.ThisAddIn.Application.Cells(1, 45).value = "DataBase Name in Tally"
                Globals.ThisAddIn.Application.Cells(1, 46).value = "This Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 47).value = "This Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 48).value = "Previous Year Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 49).value = "Previous Year End Date"
                Globals.ThisAddIn.Application.Cells(1, 50).value = "This Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 51).value = "This Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 52).value = "Previous Quarter Begin Date"
                Globals.ThisAddIn.Application.Cells(1, 53).value = "Previous Quarter End Date"
                Globals.ThisAddIn.Application.Cells(1, 54).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 55).value = "Address1"
                Globals.ThisAddIn.Application.Cells(1, 56).value = "Address2"
                Globals.ThisAddIn.Application.Cells(1, 57).value = "Address3"

                ' Formatting is applied to the untransposed block. The column autofit is repeated
                ' after the transpose because the shape of the data changes.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' minrow is the first empty row under the query result. For example, a header plus
                ' one company row gives a UsedRange of 2 rows, so minrow is 3.
                Dim minrow As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                xlWs = Globals.ThisAddIn.Application.ActiveSheet
                ' Extends the selection from A1 down to the last filled row of column A and then
                ' right to the last header. The result is copied and pasted at row minrow with the
                ' fourth PasteSpecial argument, Transpose, set to True. For example, A1:BE2 (2
                ' rows by 57 columns) lands as A3:B59, with field labels in column A and values in
                ' column B.
                xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select

                xlWs = Globals.ThisAddIn.Application.ActiveSheet
                xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & minrow & "").Select
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Excel.XlPasteType.xlPasteAll, Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, False, True)
                Dim i As Integer = minrow - 1
                ' Rows are deleted from minrow-1 up to 1, bottom first, so that each index still
                ' points at an original row. Deleting top-down would shift the transposed header
                ' into row 2 and remove it. In the example, rows 2 and then 1 go, which moves the
                ' block to A1:B57 so that field k sits on row k.
                For i = minrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' Right-aligns the value cells of selected field rows. Rows 1-3 are the first
                    ' three dates, row 9 is PIN, and rows 24, 26 and 28 are the Service Tax
                    ' division, range and Commrt codes. Rows 33-44 run from Mobile Numbers to User
                    ' Account Ids, and rows 46-53 are the year and quarter dates. Each range
                    ' extends from column B rightward, and any error is ignored so that formatting
                    ' cannot block the date read.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    xlWs = Globals.ThisAddIn.Application.ActiveSheet
                    xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    xlWs = Globals.ThisAddIn.Application.ActiveSheet
                    xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    xlWs = Globals.ThisAddIn.Application.ActiveSheet
                    xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    xlWs = Globals.ThisAddIn.Application.ActiveSheet
                    xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    xlWs = Globals.ThisAddIn.Application.ActiveSheet
                    xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    xlWs = Globals.ThisAddIn.Application.ActiveSheet
                    xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    xlWs = Globals.ThisAddIn.Application.ActiveSheet
                    xlWs.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' Splitting at column 1 and freezing keeps column A, the field labels, in view
                ' while values are scrolled sideways.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' These helpers run with errors ignored, so the date read below still happens
                    ' if either one throws.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 applies to the contiguous block around it, which here is
                    ' the transposed table.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' B46 is This Year Begin Date after the transpose. Setting the MMM-dd-yyyy
                    ' format and copying puts the cell's displayed text on the clipboard, and that
                    ' text is how the value leaves Excel.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' The clipboard text is parsed with CDate under the current culture and
                    ' rewritten as dd-MM-yyyy, the fixed pattern the parsing below expects.
                    StartDate1 = Clipboard.GetText()
                    Try
                        ' If the text can't be parsed, StartDate1 keeps the raw clipboard text.
                        ' The readings below then throw, and the outer catch leaves all four
                        ' form fields unchanged.
                        StartDate1 = Format(CDate(StartDate1), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' The last four characters of a dd-MM-yyyy string are the yyyy part. Mon_Year
                    ' is set before the date parsing, so it is assigned even when ParseExact then
                    ' throws.
                    Mon_Year = StartDate1.Substring(StartDate1.Length - 4)

                    ' ParseExact with the invariant culture reads the normalised string the same
                    ' way on any system locale. Both date pickers and both text boxes receive the
                    ' same value.
                    Input_StrDate.Value = Date.ParseExact(StartDate1, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture)
                    Ext_StrDate.Value = Date.ParseExact(StartDate1, "dd-MM-yyyy", Globalization.CultureInfo.InvariantCulture)
                    Txt_StartingPeriod1.Text = StartDate1
                    Txt_StartingPeriod.Text = StartDate1
                Catch ex As Exception

                End Try
                ' Alerts are off so that deleting the sheet does not raise Excel's confirmation
                ' prompt. The Catch repeats the same delete once before alerts are restored.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure anywhere in the layout and read block lands here. It ends the progress
                ' bar and restores alerts, but leaves the temporary sheet in the workbook.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' The outermost handler only ends the progress bar before returning. It covers
            ' failures outside the inner handlers, such as a connection that was never created.
            EndProgressBar()
            Exit Sub
        End Try
    End Sub


End Class
