' Reads the open Tally company's details over ODBC into a temporary Excel worksheet, turns them
' into a label and value list, and takes the current financial year end date from it to set two
' date pickers on the form. Control runs in this order: pick a DSN by process bitness, open an ADO
' recordset, pour it into a QueryTable, rewrite the headings, transpose the block, format it, copy
' one date cell to the clipboard, then delete the sheet. The Excel application's DisplayAlerts and
' ScreenUpdating flags, the GlobalVariable1 progress bar and the form's EndDate1 field are state
' shared with the rest of the add-in. The order of names in the query and the row-by-row layout
' after transposing must stay in step, because the end date is read from a fixed cell.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.IO.Path
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports timer = System.Timers.Timer
Imports System.Threading
Imports System.Data.Odbc

Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs entirely against the active workbook and active sheet, so it relies on nothing changing
    ''' the active sheet between the sheet being added and it being deleted.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()

        ' Alerts and screen redraw are turned off for the many select, copy and paste steps; the
        ' outer Finally turns ScreenUpdating back on whatever path the method leaves by.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            Dim Fields As String = Nothing
            Dim tables As String = Nothing
            ' The 57 names, in this order, fix the column order of the query result: headings 1 to
            ' 57 are written by position, and after transposing, field k sits in row k, so
            ' _ThisYearEnd, the 47th, ends up in row 47. Inserting or reordering a name shifts
            ' every row used below.
            Fields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            ' The Tally collection queried through the ODBC driver; the query expects it to return
            ' one row per company.
            tables = "StatCompanyOperations"

            Dim ExcelQueryT As Microsoft.Office.Interop.Excel.QueryTable
            ''Connection to Tally'''
            '' Open ADODB connection
            Dim dbconnection As Object = Nothing
            ' ADO recordset, created late-bound; it becomes the QueryTable's data source, so it
            ' has to stay open until Refresh has run.
            Dim oRS As Object = Nothing
            Dim i As Integer

            Try
                ' A 4-byte pointer means a 32-bit process, which can only use the 32-bit DSN; an
                ' 8-byte pointer selects the 64-bit DSN.
                If IntPtr.Size = 4 Then
                    dbconnection = CreateObject("ADODB.Connection")
                    dbconnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    dbconnection = CreateObject("ADODB.Connection")
                    dbconnection.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' No connection means there is nothing to import, so the method ends the progress
                ' bar and returns at once; the outer Finally still runs.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            i = 1
            Try  '' Check Tally is open or not
                ' This Open is also the check that Tally is running with a company loaded; any
                ' failure here is reported to the user as Tally not being open.
                oRS = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the whole result is fetched into a client-side cursor when
                ' the recordset opens.
                oRS.CursorLocation = 3 ' adUseClient

                ' Cursor type 1 is adOpenKeyset and lock type 3 is adLockOptimistic; the bracketed
                ' aliases become the column captions the QueryTable writes in row 1.
                oRS.Open("Select " & Fields & " from " & " " & tables & " ", dbconnection, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception

                GlobalVariable1.HttpReplace()
                GlobalVariable1.EndProgressBar()
                If dbconnection IsNot Nothing Then
                    dbconnection.Close()
                    dbconnection = Nothing
                End If
                ' The form closes after the message, so the caller receives no dates on this path.
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Return
            End Try
            ' The progress bar starts only after the recordset has opened; the failure paths
            ' before this point still call EndProgressBar.
            GlobalVariable1.STartProgressBar()
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            'Adding a worksheet'
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Deletion later goes by this name, so it must hold whichever name the new sheet
            ' actually received.
            Dim TempSheetName As String = "EndYear"
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            Catch ex As Exception

                ' Excel rejects a sheet name that already exists, so the fallback adds the current
                ' millisecond (0 to 999); if that name is also taken the exception reaches the
                ' outermost handler.
                TempSheetName = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = TempSheetName
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            'We set The Connection property to our ODBC Connection string
            ExcelQueryT = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRS, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' Replaces the shared GlobalVariable1.cDs with a new, empty DataSet before the import.
            GlobalVariable1.cDs = New DataSet

            'The next code refreshes the data in our ExcelQueryTable
            Try
                ' Refresh copies the recordset rows onto the sheet starting at A1, with the column
                ' captions in row 1.
                ExcelQueryT.Refresh()
            Finally
                ' Runs whether or not Refresh throws, so the recordset and connection are released
                ' on both paths; a Refresh exception then goes to the outermost handler.
                oRS.Close()
                oRS = Nothing
                ' The connection is closed only after Refresh has finished with it.
                dbconnection.Close()
                dbconnection = Nothing
            End Try
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Extends the selection from A1 rightwards to the last contiguous heading cell, so
                ' the $ removal only touches the heading row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                'Remove $ from headings'
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="",
                               LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                               MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The headings are overwritten by position, so cell (1, k) must describe the k-th
                ' name in Fields.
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

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ''Heading Setting Done

                Dim lastRow As Integer 'Last row counter

                ' Used range rows plus one is the first empty row below the imported block; with a
                ' heading and one company row it is 2 + 1 = 3.
                lastRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                ' The copied block runs down column A and then right along the heading row, so a
                ' blank cell in either one cuts it short.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy

                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & lastRow & "").Select
                ' Transpose turns the block into label and value columns: 2 rows by 57 columns
                ' become 57 rows by 2 columns, pasted at A3:B59 in the one-company case.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll,
                                                               Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone,
                                                               SkipBlanks:=False, Transpose:=True)

                ' Deleting from the bottom row up keeps the remaining row numbers valid; removing
                ' rows 2 and 1 moves the transposed block up to A1:B57, so row k again holds field
                ' k.
                For i = (lastRow - 1) To 1 Step -1

                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next
                Try
                    ' Right-aligns the date, PIN, code, number and period values in column B,
                    ' extended rightwards when Tally returned more than one company; these rows
                    ' follow the field order, e.g. rows 1 to 3 are the starting, books and VAT
                    ' dates and rows 46 to 53 are the year and quarter dates.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 and then freezing keeps the label column visible
                    ' while later value columns scroll.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' B47 is the value of This Year End Date, the 47th field, after the transpose
                    ' and row deletion.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    ' The number format controls the text that goes onto the clipboard, so the
                    ' date arrives in month-name, day, year form.
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"

                    Globals.ThisAddIn.Application.Selection.Copy

                Catch ex As Exception

                End Try
                Try
                    ' The clipboard text of the copied cell becomes the end date stored in
                    ' EndDate1 for the form.
                    Dim EndDate2 As String = System.Windows.Forms.Clipboard.GetText
                    EndDate1 = EndDate2
                    Try
                        EndDate2 = Format(CDate(EndDate2), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' Assigning the text to the DateTimePicker values depends on VB's implicit
                    ' string-to-date conversion; if it fails, the surrounding Catch leaves both
                    ' pickers as they were.
                    Dtp_EndDate.Value = EndDate1
                    Dtp_EndDate_Inv_New.Value = EndDate1

                Catch ex As Exception

                End Try
                ''Deleting a worksheet'
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Alerts are off so that deleting the sheet does not show Excel's confirmation
                ' prompt; they are turned back on right after.
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The temporary sheet is deleted once the date has been captured, whichever
                    ' name it was given.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(TempSheetName).delete
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True


            Catch ex As Exception
                ' A failure while reshaping or reading the sheet leaves the temporary sheet in
                ' place; this handler only ends the progress bar and turns alerts back on.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            ' Catches failures outside the inner handlers, such as sheet naming, the QueryTable
            ' setup or Refresh, and ends the progress bar before the Finally restores screen
            ' updating.
            GlobalVariable1.EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
