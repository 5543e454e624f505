' Reads the company's current financial-year start and end dates from an ODBC data source into the
' form's two date pickers, using a throwaway worksheet in the active workbook as the go-between.
' Each routine opens an ADO connection, selects 57 fixed fields from one table and loads the
' result through a QueryTable at A1 of a new sheet. It then overwrites the header row and
' transposes the block, so that field k sits in row k. The start routine formats and copies B46
' and the end routine B47; the copied text passes through the clipboard into StartDate1 or
' EndDate1 and then, via CDate, into the picker. Both routines change the application's
' DisplayAlerts and ScreenUpdating flags, use the shared clipboard and active window, and rely on
' the field order in Strfrom matching the header and row positions used later.
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Frm_TallyBalanceSheet


    ''' <summary>
    ''' Reads company and financial-year details into a temporary sheet. It sets Dtp_StartDate_Vch
    ''' from This Year Begin Date and then removes the sheet.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()

        ' Alerts and screen updating stay off for the whole routine, so the temporary sheet is
        ' never shown.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Because these assignments run before the Try, the Finally at the end of the routine
        ' covers everything that follows them.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Strfrom holds the select list and Strtable the table name; they are joined into one
            ' SELECT statement with no WHERE clause, so every row of the table is returned.
            Dim Strfrom As String = Nothing
            Dim Strtable As String = Nothing
            ' The list has 57 fields, and their order matters. The header cells written below and
            ' the row numbers used after the transpose both count from it, so field 46 (This Year
            ' Begin Date) ends up in B46. Inserting or removing a field here shifts every later
            ' position.
            Strfrom = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Strtable = "StatCompanyOperations"
            ' qt is the Excel QueryTable that copies the recordset onto the sheet. cn and rs are
            ' late-bound ADO COM objects created with CreateObject, so their members are resolved
            ' at run time.
            Dim qt As QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            ' i is reused as the row counter of the bottom-up delete loop further down.
            Dim i As Integer

            ' A failed open, such as a missing DSN, ends the progress bar and leaves the routine
            ' before any sheet is added, so the workbook is unchanged.
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The ODBC DSN must
                ' match the process bitness, so each case opens its own DSN.
                If (System.IntPtr.Size = 4) Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf (System.IntPtr.Size = 8) Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any exception from this call is swallowed, here and at the other wrapped calls,
                ' so it never stops the routine.
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try

            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is a client-side cursor. The Open call below passes cursor type 1 and lock
                ' type 3.
                rs.CursorLocation = 3
                rs.Open("Select " & Strfrom & " from  " & Strtable & " ", cn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' If the query fails, the connection is closed and the routine exits; as with a
                ' failed open, no sheet has been added yet.
                cn.Close
                cn = Nothing
                ' Unlike the other HttpReplace calls, this one has no Try of its own, so an
                ' exception here goes to the outer Catch.
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try

            ' Sheets.Add with no arguments inserts the new sheet before the active one and makes
            ' it active, which is why every later step can address it as ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Renaming fails when a sheet named StartYear already exists.
            Dim StartSheetName As String = "StartYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = StartSheetName
            Catch ex As Exception
                ' The fallback adds the current millisecond, 0-999, for example StartYear_437. The
                ' final name is kept because the delete step looks the sheet up by it.
                StartSheetName = "StartYear_" & Now().Millisecond
                ' If this name is taken as well, the exception reaches the outer Catch, the
                ' routine ends, and the added sheet keeps Excel's default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = StartSheetName
            End Try

            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The query table lands on A1 of the sheet just added and renamed.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet
            ' Refresh must run before the connection is closed on the next line, because it reads
            ' from rs over cn.
            qt.Refresh()
            cn.Close
            cn = Nothing
            ' A failure anywhere in this block jumps to its Catch, which skips the remaining
            ' steps, including the sheet delete, so in that case the temporary sheet stays in the
            ' workbook.
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Cells and Selection on the Application object refer to the active sheet, which
                ' is still the one just added.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim lngRow As Integer
                ' This selects the header row from A1 to the last header cell before the first
                ' blank.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' The Try keeps a failed Replace from skipping the header writes that follow.
                Try
                    ' Dollar signs are stripped only on Excel 14. On every version, row 1 is
                    ' overwritten by the fixed headers below.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try

                ' Headers are written by position, not by matching the returned field names.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Starting From"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Books From"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "VAT Applicable Date"
                ' Column 4 and column 54 both receive the text Name.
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
                ' Column 46 is the field this routine formats and reads back after the transpose;
                ' column 47 is the one the end routine reads.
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
                ' Column 57 is the last field in Strfrom, so row 1 now runs unbroken from A1 to
                ' BE1.
                Globals.ThisAddIn.Application.Cells(1, 57).value = "Address3"

                ' The tab colour, column widths and alignment apply to the sheet in its
                ' untransposed layout.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' UsedRange covers the header row and the query rows, so the top and left
                ' alignment reach every filled cell at this point.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' After the transpose the header cells form column A, and they keep this bold
                ' because the paste uses xlPasteAll.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' This is the first empty row below the query result, assuming the data starts at
                ' row 1. A header plus one record gives 3.
                lngRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' From A1, End(xlDown) stops at the last filled cell before a blank in column A,
                ' so the height of the block depends on the Starting From field being filled in
                ' each record. With one record this gives A1:A2, and the next line widens it to
                ' A1:BE2.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                ' The paste target starts below the used range, so the transposed block cannot
                ' overlap its source: A1:BE2 (2 rows by 57 columns) pastes as A3:B59 (57 rows by 2
                ' columns).
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lngRow & "").Select
                ' Transposing turns each field into a row, with header text in column A and values
                ' in column B. Field k then sits in row k of the pasted block.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:= _
                    XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, _
                    Transpose:=True)
                ' Deleting bottom-up removes the original rows without shifting rows that are
                ' still to be deleted. This moves the transposed block to row 1. Example: one data
                ' row gives lngRow = 3, so rows 2 and then 1 are deleted.
                For i = lngRow - 1 To 1 Step -1
                    ' Each delete moves the rows below it up by one, so the block that started at
                    ' lngRow ends up starting at row 1; for example, A3:B59 becomes A1:B57.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next

                ' This block only sets alignment, so a failure here is swallowed and the date
                ' read-back below still runs.
                Try
                    ' After transposing, the row numbers equal the field positions in Strfrom.
                    ' Rows 1-3 are the opening dates, row 9 is PIN and rows 46-53 are the year and
                    ' quarter dates.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    ' With one record only column B holds values, so End(xlToRight) from B1 meets
                    ' no filled cell and runs to the sheet's last column; the right alignment then
                    ' covers the rest of rows 1 to 3 as well.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    ' Row 24 is the Service Tax Division Code field; rows 26 and 28 below are the
                    ' Range and Commrt codes.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    ' Rows 33 to 44 run from Mobile Numbers through the due dates to User Account
                    ' Ids.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' With one split column and FreezePanes, column A (the field names) stays visible
                ' while scrolling right.
                With Globals.ThisAddIn.Application.ActiveWindow
                    'freeze panes after the first column
                    .SplitColumn = 1
                    'set split row to 0 (no freeze panes on row)
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                ' Widths are fitted again because the transposed layout has different column
                ' contents.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' B46 holds This Year Begin Date, field 46 in Strfrom. Its display format
                    ' decides the text that the clipboard read below receives.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' The copy overwrites whatever the user had on the clipboard.
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try

                ' Any failure in reading or parsing the date is swallowed, so the routine still
                ' goes on to delete the sheet.
                Try

                    ' GetText returns the cell as displayed: three-letter month, day and
                    ' four-digit year, separated by hyphens.
                    Dim gettext As String = System.Windows.Forms.Clipboard.GetText()
                    ' StartDate1 receives the clipboard text as copied, and it is set even when
                    ' the parse into the picker fails.
                    StartDate1 = gettext
                    Try
                        gettext = Format(CDate(gettext), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' CDate parses with the current culture. If parsing fails, the catch leaves
                    ' the picker at its previous value.
                    Dtp_StartDate_Vch.Value = CDate(StartDate1)
                Catch ex As Exception

                End Try
                ' The selection is reset before the sheet is removed.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The sheet is deleted only after the clipboard has been read, so the copied cell
                ' still exists when its text is fetched. DisplayAlerts is False so the delete does
                ' not raise a confirmation prompt.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(StartSheetName).delete

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' This path restores DisplayAlerts when a step above fails after the sheet was
                ' added.
                GlobalVariable1.EndProgressBar()
                ' Only the alerts flag and the progress bar are reset here; ScreenUpdating is left
                ' to the Finally.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            ' On the normal path the progress bar is ended here; each Catch ends it as well.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Errors from the sheet add, the rename fallback, the QueryTable setup or Refresh
            ' arrive here; a sheet that was already added is left in place.
            GlobalVariable1.EndProgressBar()
        Finally
            ' The Finally runs on every exit from the Try, including the Exit Sub paths, so both
            ' flags end up True whatever happened.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub


    ''' <summary>
    ''' Repeats the start routine step for step, with three differences: the temporary sheet is
    ''' named EndYear, the cell read back is B47 (field 47, This Year End Date), and the result goes
    ''' to EndDate1 and Dtp_EndDate_Vch. Each routine opens its own connection and creates and
    ''' deletes its own sheet, so the two can run one after the other in either order.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim Strfrom As String = Nothing
            Dim Strtable As String = Nothing
            ' This select list must stay identical to the start routine's, field for field,
            ' because both routines use the same header texts and the same row numbers after the
            ' transpose.
            Strfrom = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            Strtable = "StatCompanyOperations"
            Dim qt As QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer

            Try
                ' The 32-bit and 64-bit branches differ only in the DSN they open.
                If (System.IntPtr.Size = 4) Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf (System.IntPtr.Size = 8) Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Leaving here skips everything else; only the Finally still runs.
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try

            i = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                rs.CursorLocation = 3
                rs.Open("Select " & Strfrom & " from  " & Strtable & " ", cn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' On a failed query the routine exits before the EndYear sheet is added.
                cn.Close
                cn = Nothing
                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try

            ' The new sheet becomes active and is the target of every ActiveSheet reference that
            ' follows, until it is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' EndYear differs from StartYear, so a start sheet left behind by a failed start run
            ' does not force this rename into its fallback.
            Dim EndSheetName As String = "EndYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndSheetName
            Catch ex As Exception
                ' The fallback gives names such as EndYear_812. If a sheet of that name already
                ' exists, this line throws and the routine ends through the outer Catch.
                EndSheetName = "EndYear_" & Now().Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndSheetName
            End Try

            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is anchored at A1 of the sheet just added; the header, transpose and
            ' row-number logic below all assume that position.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet
            qt.Refresh()
            cn.Close
            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim lngRow As Integer
                ' Selecting from A1 to the last contiguous cell in row 1 limits the Excel 14
                ' dollar-sign replace to the header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Try
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                            :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try

                ' These 57 texts replace the field names the query returned, one per column in
                ' Strfrom order.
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
                ' Column 47, This Year End Date, is the cell this routine formats and reads; after
                ' the transpose it becomes B47.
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

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' This is the used-range row count plus one. For a header and one record it is 3,
                ' the row where the transposed copy is pasted.
                lngRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The copy block runs from A1 down to the last filled cell in column A and then
                ' out to column BE, which is A1:BE2 for one record.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lngRow & "").Select
                ' Transpose turns the 2 by 57 block into 57 by 2, so each field becomes one row
                ' with its label in A and its value in B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:= _
                    XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, _
                    Transpose:=True)
                ' For one record, rows 2 and 1 are deleted in that order, which pulls the
                ' transposed block up to A1:B57.
                For i = lngRow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next

                Try
                    ' The row numbers are the same as in the start routine, since the field order
                    ' is the same.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' SplitColumn 1 with SplitRow 0 freezes only column A once FreezePanes is
                    ' turned on below.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With

                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' After the transpose B47 holds This Year End Date; the MMM-dd-yyyy format
                    ' fixes the text that reaches the clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    ' The copy replaces the clipboard's previous contents, including whatever the
                    ' start routine left there.
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try

                Try

                    ' When the clipboard holds no text, CDate below throws, the Catch swallows it,
                    ' and the picker keeps its old value.
                    Dim gettext As String = System.Windows.Forms.Clipboard.GetText()
                    ' EndDate1 is set from the raw clipboard text before any parsing, so it
                    ' changes even when the picker does not.
                    EndDate1 = gettext
                    Try
                        gettext = Format(CDate(gettext), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' CDate parses with the current culture, so the month abbreviation Excel wrote
                    ' must be one that culture accepts.
                    Dtp_EndDate_Vch.Value = CDate(EndDate1)
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' The delete looks the sheet up by EndSheetName, which holds the fallback name
                ' when the rename fell back.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndSheetName).delete

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' A failure in the formatting and read-back block lands here; on this path the
                ' EndYear sheet is not deleted.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Errors from the sheet add, the QueryTable setup or Refresh come here; the progress
            ' bar is ended, and the flags are left to the Finally.
            GlobalVariable1.EndProgressBar()
        Finally
            ' As in the start routine, these two lines run however the Try was left, so Excel is
            ' never left with updating or alerts switched off.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try

    End Sub

End Class
