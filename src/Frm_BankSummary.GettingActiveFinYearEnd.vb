' Reads company master data from Tally over an ODBC data source and uses a temporary Excel sheet
' to pull out the current financial year end date. An ADO connection and recordset feed an Excel
' QueryTable, which lands the rows on a new sheet. The sheet is then relabelled, transposed and
' formatted, so that each Tally field sits on its own row. The "This Year End Date" value is
' copied through the clipboard into EndDate1 and Dtp_EndDate, and the sheet is then deleted.
' Alerts and screen updating are switched off for the run and restored in the outer Finally on
' every exit path, including the early Exit Sub ones.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop


Partial Public Class Frm_BankSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Control flow runs connect, open recordset, start progress bar, add sheet, refresh, reshape,
    ''' read date, delete sheet. Each failure before the reshape exits early, and a failure after it
    ''' shows a message and removes the sheet.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Suppressing alerts keeps the later sheet deletions from asking for confirmation, and
        ' stopping screen updating hides the select/copy/paste steps; the outer Finally turns both
        ' back on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim r1 As String
            Dim r2 As String
            ' Holds 57 fields in a fixed order that the header writes below rely on: field n
            ' becomes column n, and after the transpose it becomes row n, so field 47
            ' (_ThisYearEnd) ends up in B47.
            r1 = ("$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3")
            r2 = "StatCompanyOperations"

            Dim QT As Microsoft.Office.Interop.Excel.QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Dim r As Integer
            Dim EndYearSheetName As String = "EndYear"
            Try
                ' The DSN is picked by process bitness: a 4-byte pointer means a 32-bit process
                ' and the 32-bit DSN, an 8-byte pointer means the 64-bit one.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch exConnect As Exception
                ' A connection failure ends here; the outer Finally still runs after Exit Sub and
                ' restores alerts and screen updating.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch exReplace1 As Exception

            End Try

            r = 1

            Try
                rs = CreateObject("ADODB.Recordset")

                rs.CursorLocation = 3 'Use client cursor to enable .RecordCount

                ' The arguments 1 and 3 are the ADO keyset cursor and optimistic lock constants,
                ' and the SQL is assembled from the field list and table name above.
                rs.Open("Select " & r1 & " from  " & r2 & " ", cn, 1, 3)

                Try
                    Call HttpReplace()
                Catch exReplace2 As Exception

                End Try
            Catch exOpen As Exception
                ' If the query cannot be opened, the connection is closed, the form itself is
                ' closed and the method stops before any sheet is created.
                cn.Close()
                Call HttpReplace()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Close()
                Exit Sub
            End Try

            ' The progress bar starts only once both the connection and the recordset are known to
            ' work, so the early-exit paths above never leave a bar they did not start.
            Call STartProgressBar()

            Try
                Call HttpReplace()
            Catch exReplace3 As Exception

            End Try

            ' Sheets.Add inserts a sheet before the current one and activates it, so every later
            ' ActiveSheet reference means this new sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Renaming fails if a sheet with that name already exists; the fallback adds the
            ' current millisecond (for example "EndYear_417"). EndYearSheetName always holds the
            ' name actually used, so the deletes below hit the right sheet.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "EndYear"
            Catch exSheet As Exception
                EndYearSheetName = "EndYear_" & Now.Millisecond
                Globals.ThisAddIn.Application.ActiveSheet.Name = EndYearSheetName
            End Try

            Try
                Call Delimiters()
            Catch exDelimiters As Exception

            End Try

            ' The QueryTable is bound to the open recordset and anchored at A1 of the new sheet,
            ' so its data block starts at row 1.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' cDs is replaced with a new empty DataSet before the refresh.
            cDs = New DataSet
            Try
                ' Refresh copies the recordset rows onto the sheet, and the Finally closes the
                ' connection even if the refresh throws.
                QT.Refresh()
            Finally
                ' Once the refresh ends, the connection is no longer needed.
                cn.Close()
            End Try

            ' Dropping the reference is all that is left once the connection is closed.
            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Row 1 is selected from A1 rightwards to the last filled cell, and every "$" in
                ' it is removed with a partial, case-insensitive match.
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Headers are written by position, so this list must stay in step with the field
                ' order in r1: adding or reordering a field there shifts every later label and the
                ' B47 lookup.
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

                ' Tab colour, column widths, top/left alignment and a bold header row are applied
                ' before the transpose, so the copied block carries these formats with it.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Dim rr As Integer
                ' rr is the first empty row under the data. Example: a header plus one company row
                ' gives 2 used rows, so rr = 3.
                rr = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' The selection grows down and then right from A1 to cover the whole block, which
                ' is copied and pasted transposed at row rr. A 2x57 block becomes 57 rows by 2
                ' columns starting at A3.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & rr & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deleting from row rr-1 up to row 1 removes the original block bottom-up, so row
                ' numbers not yet visited stay valid. With rr = 3, rows 2 and 1 go, and the
                ' transposed block moves up to A1:B57.
                For r = rr - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(r, 1).Entirerow.delete()
                Next r

                ' The transposed rows hold dates and codes that are right-aligned: 1-3, 9, 24, 26,
                ' 28, 33-44 and 46-53. Each range extends rightwards to cover every value column.
                ' An alignment error is ignored.
                Try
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
                Catch exAlign As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Splitting at column 1 with no row split freezes column A, which after the
                ' transpose holds the field labels.
                With Globals.ThisAddIn.Application.ActiveWindow
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Failures in these two renaming steps are ignored so that reading the date
                    ' still goes ahead.
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch exHarmonise As Exception

                End Try

                Try
                    ' B47 holds the This Year End Date value. It is given an explicit date format
                    ' before copying, so the clipboard receives the text as it is displayed in
                    ' that format.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch exCopy As Exception

                End Try

                ' Fetching value from clipboard
                Try
                    Dim TempClp As String
                    ' EndDate1 is taken from the raw clipboard text. The dd-MM-yyyy reformat that
                    ' follows only changes TempClp, and a CDate failure there is swallowed.
                    TempClp = Clipboard.GetText
                    EndDate1 = TempClp
                    Try
                        TempClp = Format(CDate(TempClp), "dd-MM-yyyy")

                    Catch exc20 As Exception

                    End Try
                    ' Assigning the text to the date picker depends on it converting to a date. If
                    ' that conversion throws, the exc4 handler leaves Dtp_EndDate unchanged.
                    Dtp_EndDate.Value = EndDate1
                Catch exc4 As Exception
                End Try

                ' The sheet was only scaffolding for reading the date, so it is deleted by its
                ' recorded name with alerts off to skip Excel's confirmation prompt.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndYearSheetName).delete()
                Catch exc21 As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch exLastTaskbar As Exception
                EndProgressBar()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(EndYearSheetName).delete()
                Catch exc22 As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("The financial year end date could not be read from Tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End Try

            ' On the normal path the progress bar is ended here, after the sheet has been removed.
            Call EndProgressBar()
        Catch ex As Exception
            ' Unexpected errors are reduced to ending the progress bar, with no message shown.
            EndProgressBar()
        Finally
            ' These flags are restored on every exit, including the early Exit Sub paths inside
            ' the Try.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
