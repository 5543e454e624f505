' Reads company settings through an ODBC data source into a temporary Excel sheet and reshapes
' them into a two-column label/value list. It then copies the This Year Begin Date value into
' Txt_StartingPeriod and deletes the sheet, so only the text box keeps the result. An ADO
' connection and recordset feed a QueryTable on a newly added sheet, and both are closed once
' Refresh has copied the rows into cells. After the headers are rewritten, the block is transposed
' so that each field becomes a row, and the wanted cell is read through the clipboard. Every exit
' path calls EndProgressBar and turns DisplayAlerts and ScreenUpdating back on.
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_LedgerVoucher
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only for its side effects on Txt_StartingPeriod and the workbook. Errors are caught
    ''' rather than passed to the caller, so a failed load just leaves the text box unchanged.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        ' These stay off for the whole load and are turned back on at every exit.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim oQt As Excel.QueryTable
            Dim iLoop As Integer
            Dim strCompField As String = Nothing
            Dim strTableName As String = Nothing
            ' The order of this field list fixes the column order of the query result. The header
            ' labels written below by column number, and the B-column row addresses used after
            ' transposing, depend on it. Field 46 is _ThisYearBeg, which is the value finally read
            ' from B46. Adding or reordering fields means updating all three places.
            strCompField = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            strTableName = "StatCompanyOperations"
            STartProgressBar()
            Dim objConn As Object = Nothing
            Dim objRs As Object = Nothing
            Try
                ' IntPtr.Size tells the process bitness: 4 means a 32-bit process and 8 means a
                ' 64-bit one. Each opens its own DSN, because an ODBC DSN is registered separately
                ' for each bitness.
                If IntPtr.Size = 4 Then
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    objConn = CreateObject("ADODB.Connection")
                    objConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                HttpReplace() 'for error
            Catch ex As Exception

            End Try
            iLoop = 1
            Try
                objRs = CreateObject("ADODB.Recordset")
                ' Under the standard ADO constants, CursorLocation 3 is a client-side cursor, and
                ' the Open arguments 1 and 3 ask for a keyset cursor with optimistic locking. A
                ' client-side recordset is what the QueryTable reads from below.
                objRs.CursorLocation = 3
                objRs.Open("Select " & strCompField & " from  " & strTableName & " ", objConn, 1, 3)
            Catch ex As Exception
                ' The connection is already open at this point, so it is closed before returning.
                ' Otherwise it would stay open after a failed query.
                objConn.Close()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
            Try
                HttpReplace() 'for error
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active. Every later ActiveSheet and Selection
            ' reference relies on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Sheet names must be unique within a workbook, so renaming fails if a StartYear
                ' sheet already exists. The fallback then appends the current millisecond to the
                ' name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear_" & Now.Millisecond
            End Try
            ' Keeps a direct reference to the temporary sheet, so the cleanup paths can delete it
            ' even if it is no longer the active sheet.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                Delimiters() 'for error
            Catch ex As Exception

            End Try
            ' The ADO recordset itself is passed as the QueryTable connection, with the result
            ' landing at A1 of the active sheet. Row 1 gets the field aliases and the data rows
            ' start in row 2.
            oQt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' The recordset and connection are closed only after Refresh, because Refresh reads
            ' the recordset that depends on the connection. A failed Refresh removes the sheet.
            Try
                oQt.Refresh()
            Catch
                objTempSheet.delete
                ' The rethrow skips all formatting. The outer handler ends the progress bar, and
                ' the closing lines restore the Excel settings.
                Throw
            Finally
                objRs.Close()
                objConn.Close()
            End Try
            objConn = Nothing
            Try
                ' Alerts are kept off because deleting rows and sheets would otherwise stop at
                ' Excel confirmation prompts.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips any leftover $ from the header row, across the contiguous headers to the
                ' right of A1, before the labels are overwritten.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Each label must sit at the same column position as its field in the query list.
                ' For example, column 46 is This Year Begin Date, which matches _ThisYearBeg.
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
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' xx is the first empty row below the data. With one header row and one company
                ' row, xx is 3.
                Dim xx As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Selects from A1 down to the last filled cell in column A, then across to the
                ' last filled header. This gives the whole header-plus-data block, for example
                ' A1:BE2 for one company.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & xx & "").Select
                ' Pasting with Transpose turns the block's columns into rows. With one company,
                ' the 2 rows by 57 columns become A3:B59: labels in column A and values in column
                ' B.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deletes the original rows from xx-1 up to 1, moving the transposed block up to
                ' start at row 1. In the example, rows 2 and 1 are removed and the list ends up in
                ' A1:B57. Row n in column B now holds field n of the query list. iLoop is reused
                ' here as the row counter.
                For iLoop = xx - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(iLoop, 1).Entirerow.delete
                Next
                ' These row addresses follow the field order. Rows 1-3 are the starting and VAT
                ' dates, 9 is PIN, and 24, 26 and 28 are the service tax codes. Rows 33-44 run
                ' from mobile numbers to user account ids, and 46-53 are the year and quarter
                ' dates. Each range is extended right to cover every company column and is
                ' right-aligned. Errors are ignored, so formatting problems do not stop the load.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1:B3").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B9").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B24").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B26").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B28").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B33:B44").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46:B53").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting after column 1 and freezing panes keeps the label column visible when
                ' scrolling across company columns.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' Both calls sit in a shared Try, so a failure in HormoniseColName also skips
                ' HormoniseWorksheetName without stopping the load.
                Try
                    HormoniseColName() 'for error
                    HormoniseWorksheetName() 'for error
                Catch ex As Exception

                End Try

                Try
                    ' B46 is the This Year Begin Date value of the first company column after
                    ' transposing. It is copied so that its displayed text can be read from the
                    ' clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select()
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try

                Try
                    Dim strVal As String = Clipboard.GetText
                    ' Copying a single Excel cell puts its text on the clipboard followed by a
                    ' line break, which TrimEnd removes before the value goes into the text box.
                    ' If the clipboard read fails, the text box keeps its previous value.
                    Txt_StartingPeriod.Text = strVal.TrimEnd(ControlChars.Cr, ControlChars.Lf)
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' Deletes the temporary sheet by name first. If that lookup fails, the stored
                    ' reference is used instead, so the sheet is removed in either case.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' An error anywhere in the formatting still removes the temporary sheet, ends the
                ' progress bar and turns alerts back on.
                EndProgressBar()
                Try
                    objTempSheet.delete
                Catch
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' This is reached both after successful formatting and after the formatting handler.
            ' On the error path EndProgressBar has already run once.
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' This closing restore runs after normal completion and after any exception handled by the
        ' outer Catch. It covers every path that does not leave through the two early Exit Sub
        ' branches.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
