' Reads company records from the ODBC data source through an ADO recordset into a scratch
' worksheet, turns them into a labelled, transposed sheet, and takes the first company's This Year
' Begin Date for the form. The path runs from the connection to the recordset, then through a
' QueryTable refresh onto a new sheet, where the header row is relabelled, the block is transposed
' so each field becomes a row, and the date is passed through the clipboard into StartDate1 and
' Txt_StartingPeriod. The connection and recordset must stay open until Refresh has run. Excel
' alerts and screen updating are off for the whole run and are switched back on at the end. Each
' exit after the progress bar starts calls EndProgressBar.
Imports System.Runtime.InteropServices
Imports excel = Microsoft.Office.Interop.Excel
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Data.OleDb
Imports System.Drawing.Printing

Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

#Region "Fetching Controls Data - from ODBC"

    ''' <summary>
    ''' Alerts stay off so that deleting the scratch sheet later raises no confirmation prompt.
    ''' Screen updating stays off so the many Select calls below do not redraw the window.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try

            Dim fldr_1 As String = Nothing
            Dim tbl_2 As String = Nothing

            ' The order of these fields fixes the column order of the fetched data. The header
            ' captions written from column 1 to 57 below, and the fixed rows that are
            ' right-aligned after the transpose, depend on this order. Adding, removing or moving
            ' a field means shifting both of those to match.
            fldr_1 = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            tbl_2 = "StatCompanyOperations"
            GlobalVariable1.STartProgressBar()

            Dim wsQueryTable As Excel.QueryTable

            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Try
                ' IntPtr.Size tells whether the process is 32-bit or 64-bit, and the matching DSN
                ' is opened, because an ODBC DSN is registered for one bitness.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;") '##Database credentials 
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;") '##Database credentials 
                End If
            Catch ex As Exception
                ' If the connection fails, the Excel flags are restored here and the method
                ' quietly returns before any sheet is created.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                ' Any error from this call is ignored, so it cannot stop the import. The same
                ' holds for the later calls to it and to Delimiters.
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try
            Dim i As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset") ' #retrieve table data using adodb 
                ' A client-side cursor fetches the whole result into the recordset. The QueryTable
                ' below then reads the data from there.
                rs.CursorLocation = 3 '- adUseClient
                ' The field list and table name are joined into one SELECT statement, and every
                ' row of the table is returned.
                rs.Open("Select " & fldr_1 & " from  " & tbl_2 & " ", cn, 1, 3) '##SQL query  
                Try
                    GlobalVariable1.HttpReplace()

                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' If the query fails, the open connection is closed, and the flags are restored
                ' before returning.
                cn.Close()
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()

            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet the active one. All the ActiveSheet references below
            ' rely on that, until the sheet is deleted.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' If a sheet named StartYear already exists, the rename throws. The fallback then
                ' adds the current millisecond (0 to 999), giving a name such as StartYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' The sheet object is kept so it can still be deleted if its name or the active sheet
            ' changes later.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' Worksheets(ActiveSheet.index) is the scratch sheet just added, so the QueryTable's
            ' output starts at its cell A1.
            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
                wsQueryTable = .QueryTables.Add(Connection:=rs, _
                                Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))  '##destination cell 

            End With
            ' The shared DataSet is replaced with a fresh, empty one here. Nothing in this method
            ' fills it.
            GlobalVariable1.cDs = New DataSet()
            ' Refresh writes field names to row 1 and one row per company from row 2.
            ' The recordset and connection are closed only after Refresh, because the query table
            ' reads from the open recordset. A failed Refresh removes the sheet.
            Try
                wsQueryTable.Refresh()
            Catch
                objTempSheet.delete
                ' The rethrown error is caught by the outermost handler, which ends the progress
                ' bar. The Finally block has already closed the recordset and connection by then.
                Throw
            Finally
                rs.Close()
                cn.Close()
            End Try
            ' The local connection reference is dropped after closing. The recordset variable
            ' keeps its closed object.
            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select
                ' Removes "$" from the header row only, because the selection runs from A1 to the
                ' last filled cell of row 1. Fields without an alias can come back with that
                ' prefix.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=excel.XlLookAt.xlPart, SearchOrder:=excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The captions are written by column position, from 1 to 57. They overwrite
                ' whatever names the query returned, so each caption must stay at the same
                ' position as its field in the SELECT list.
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

                ' Columns are auto-fitted before the transpose as well as after it. The row-1 bold
                ' set below moves with the copy, because PasteSpecial uses xlPasteAll.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                ' The first empty row below the data becomes the paste target, so the transposed
                ' copy never overlaps its source. For example, one company gives 2 used rows, and
                ' the paste starts at row 3.
                Dim LastrowHRLReport As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                ' The selection grows down column A to the last contiguous filled cell, then right
                ' along the top row. It covers the header row plus one row per company, as long as
                ' column A has no blanks.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlDown)).Select

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select

                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & LastrowHRLReport & "").Select

                ' Transpose turns the n-by-57 block into 57 rows by n columns. Column A then holds
                ' the captions, and each company fills one column from B onward. With one company,
                ' A1:BE2 becomes A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=excel.XlPasteType.xlPasteAll, Operation:=excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)

                ' Rows above the pasted block are deleted from the bottom up. Each deletion shifts
                ' only the rows below it, so the lower indices still point at untouched rows.
                ' Afterwards the transposed block starts at A1: in the one-company example, A3:B59
                ' moves to A1:B57.
                For i = LastrowHRLReport - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete
                Next


                Try
                    ' These row numbers match the transposed field order. Rows 1 to 3 are the
                    ' first three date fields, row 9 is PIN, rows 24, 26 and 28 are code fields,
                    ' rows 33 to 44 run from Mobile Numbers to User Account Ids, and rows 46 to 53
                    ' are the year and quarter dates. Each is right-aligned from column B to its
                    ' last filled cell.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = excel.XlHAlign.xlHAlignRight


                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

                Dim Win As excel.Window = Globals.ThisAddIn.Application.ActiveWindow
                ' SplitColumn = 1 and SplitRow = 0, followed by FreezePanes, freeze column A only.
                ' The field captions then stay visible while scrolling across companies.
                Win.SplitColumn = 1
                Win.SplitRow = 0
                Win = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Errors from these two calls are ignored. Formatting and the date read below
                    ' go ahead either way.
                    Call GlobalVariable1.HormoniseColName()
                    Call GlobalVariable1.HormoniseWorksheetName()

                Catch ex As Exception

                End Try


                Try
                    ' After the transpose, B46 holds the first company's This Year Begin Date.
                    ' Setting the format to "MMM-dd-yyyy" fixes the text that the clipboard
                    ' receives when the cell is copied.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try

                Dim defaultDate As String
                Try
                    ' The cell copied above is read back as text from the Windows clipboard. This
                    ' replaces whatever the user had there. StartDate1 keeps the text exactly as
                    ' copied, in the month-first form.
                    defaultDate = Clipboard.GetText()
                    StartDate1 = defaultDate
                    Try
                        ' CDate parses the copied text, and Format writes it day-first. For
                        ' example, Apr-01-2024 becomes 01-04-2024. If parsing fails, the raw
                        ' clipboard text stays in defaultDate.
                        defaultDate = Format(CDate(defaultDate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try

                    ' The text box therefore shows either the day-first date or, if parsing
                    ' failed, the unparsed text. If the clipboard read itself fails, the text box
                    ' is left unchanged.
                    Txt_StartingPeriod.Text = defaultDate

                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Try
                    ' The sheet served only as scratch space for reading the date. It is deleted
                    ' by its current name, and if that lookup fails, through the object kept
                    ' earlier.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' An error while shaping the sheet still removes the temporary sheet.
                GlobalVariable1.EndProgressBar()
                Try
                    ' The delete is wrapped in its own Try, so a failure here cannot escape this
                    ' handler. The outer restore lines then still run.
                    objTempSheet.delete
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


            ' Reached both on success and after the shaping handler above, which has already
            ' called EndProgressBar once.
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
        End Try
        ' Runs on every path that reaches the end of the method, including the outer catch. This
        ' puts alerts and screen updating back on for the user.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True


    End Sub


#End Region


End Class
