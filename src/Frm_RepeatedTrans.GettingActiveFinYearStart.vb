' Pulls a company's statutory and financial-year settings from an ODBC data source into a scratch
' Excel worksheet, then uses that sheet to fill the form's start-date controls. An ADO connection
' and a client-side recordset feed an Excel QueryTable at A1. The header row is relabelled and the
' block is transposed, so column A holds the labels and column B the values. The cell for This
' Year Begin Date is then formatted and copied, and its clipboard text is parsed into
' Dtp_StartDate, Txt_StartingPeriod, StartDate1 and Mon_Year before the scratch sheet is deleted.
' The order of steps matters because every Excel action works on the active sheet and the current
' selection.
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualStudio.Tools.Applications
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json.Linq
Imports WINCER_GRD.DynamicGRD
Imports WINCER_Tab.CustomTabControl
Imports WINCER_PF.Utility
Imports WINCER_PF.TadEvents
Imports WINCER_GRD
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Linq
Imports System.Net.Http
Imports System.Management
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO


Partial Public Class Frm_RepeatedTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Errors are swallowed throughout, so callers get no signal of failure beyond the form fields
    ''' possibly keeping their old values. Alerts and screen updating are switched off first so that
    ''' sheet creation and deletion run without prompts or flicker.
    ''' </summary>
    Private Sub GettingActiveFinYearStart()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim strFields As String = Nothing
        Dim strTables As String = Nothing
        Try
            Dim mIntNoOfRows As Integer
            Dim mStrStart As String = Nothing
            Dim mStrEmail As String = Nothing
            Dim x As Integer = Nothing


            strFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"

            strTables = "StatCompanyOperations"

            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim CnnCompany As Object = Nothing
            Dim objRs As Object = Nothing
            Try
                ' The DSN is picked by process bitness: IntPtr.Size is 4 in a 32-bit process and 8
                ' in a 64-bit one, and ODBC data sources are registered separately for each, so
                ' the other name would not open.
                If System.IntPtr.Size = 4 Then

                    CnnCompany = CreateObject("ADODB.Connection")
                    CnnCompany.Open("DSN=TallyODBC_9000;")

                ElseIf System.IntPtr.Size = 8 Then

                    CnnCompany = CreateObject("ADODB.Connection")
                    CnnCompany.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' A failed connection ends the progress bar and restores screen updating, then
                ' leaves before any sheet is created.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' HttpReplace is called at several points with its errors ignored, so a failure
                ' there never stops the import.
                HttpReplace()
            Catch ex As Exception
            End Try
            ' x is reused later as the downward row counter in the delete loop, which overwrites
            ' this value.
            x = 1
            Try
                objRs = CreateObject("ADODB.Recordset")
                objRs.CursorLocation = 3 'adUseClient
                ' The recordset is opened with a keyset cursor (1) and optimistic locking (3). The
                ' 57 selected fields must stay in this order, because the header labels written
                ' below and the fixed row addresses used after transposition depend on field
                ' position; for example, B46 is This Year Begin Date.
                objRs.Open("Select " & strFields & " from  " & strTables & " ", CnnCompany, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' A failed query closes the connection before leaving, so no sheet is added on
                ' this path either.
                CnnCompany.Close()
                HttpReplace()
                EndProgressBar()
                Exit Sub
            End Try
            Try

                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and everything that follows addresses
            ' ActiveSheet and Selection, so no other sheet may be activated before the final
            ' delete.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear"
            Catch ex As Exception
                ' If a sheet named StartYear already exists, the rename throws and a millisecond
                ' suffix from 0 to 999 is appended instead, e.g. StartYear_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StartYear" & "_" & Now.Millisecond
            End Try
            ' The reference is kept so that the scratch sheet can still be deleted at the end even
            ' if its name has been changed in between.
            Dim objTempSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Try
                ' Delimiters runs before the QueryTable is added, and any error it raises is
                ' ignored.
                Delimiters()
            Catch ex As Exception

            End Try

            ' The recordset itself serves as the QueryTable's connection, and the results land at
            ' A1 of the new sheet, with field names in row 1 and records below.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            ' This only resets cDs to an empty DataSet; nothing in this method fills it.
            cDs = New DataSet
            Try
                ' The connection is closed whether or not the refresh succeeds. A refresh error
                ' then goes to the outermost catch, which skips the formatting and date steps.
                qt.Refresh()
            Finally
                CnnCompany.Close()
            End Try
            CnnCompany = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' Unaliased fields such as $Name come back with their dollar sign in the header,
                ' so the sign is stripped from row 1 before the labels are overwritten.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Each of the 57 columns gets a fixed label by position, matching the order of the
                ' fields in strFields.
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
                ' The data starts at A1, so the used-range row count is the last filled row, and
                ' one more gives the first empty row below it. With one header and one record, the
                ' count is 2 and the paste goes to A3.
                Dim mintEndNum As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                ' The copied block runs down column A from A1 to the last filled cell before a
                ' gap, then across to the last filled column.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Copy
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" & mintEndNum).Select
                ' Transpose turns the 57 columns into 57 rows, so column A gets the labels and
                ' column B onward gets the values of each record.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteAll, Operation:=Excel.XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Rows above the pasted block are deleted from the bottom upward so that deleting
                ' one row does not shift the index of the next. In the example above, rows 2 and 1
                ' are removed and the transposed block moves up to start at A1.
                For x = mintEndNum - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(x, 1).Entirerow.delete
                Next
                Try
                    ' After transposition, row numbers match field positions. These ranges
                    ' therefore right-align the value cells of rows 1 to 3, 9, 24, 26, 28, 33 to
                    ' 44 and 46 to 53, which hold the dates, the PIN, the code numbers and the due
                    ' dates.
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
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").select
                Dim Wn As Microsoft.Office.Interop.Excel.Window
                Wn = Globals.ThisAddIn.Application.ActiveWindow
                ' Splitting after column A and freezing the panes keeps the label column in view
                ' while scrolling across the value columns.
                Wn.SplitColumn = 1
                Wn.SplitRow = 0
                Wn = Nothing
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Both calls act on the active scratch sheet, and their failures are ignored
                    ' so that the date read below still runs.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B46 holds This Year Begin Date after transposition. It is given a month-name
                    ' format and copied so that its displayed text can be read back from the
                    ' clipboard.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B46").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy
                Catch ex As Exception

                End Try
                Try
                    Dim StartDate As String
                    ' Copying a cell puts its displayed text on the clipboard, so the value
                    ' arrives in the format just set on B46 rather than as an underlying date
                    ' number.
                    StartDate = Clipboard.GetText()
                    ' StartDate1 keeps the text exactly as copied, while StartDate is reformatted
                    ' for display.
                    StartDate1 = StartDate
                    Try
                        ' If the copied text parses as a date such as 1 April 2023, StartDate
                        ' becomes 01-04-2023; if it does not parse, the copied text is kept as it
                        ' is.
                        StartDate = Format(CDate(StartDate), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' This parses the copied text, not the reformatted one. If it throws, the
                    ' catch skips setting Mon_Year and the text box, so both keep their previous
                    ' values.
                    Dtp_StartDate.Value = CDate(StartDate1)
                    ' The last four characters of the dd-MM-yyyy text are the year, so 01-04-2023
                    ' gives 2023.
                    Mon_Year = StartDate.Substring(StartDate.Length - 4)
                    Txt_StartingPeriod.Text = StartDate
                Catch ex As Exception

                End Try

                ' Selecting A1 moves the selection off the copied cell before the sheet is
                ' removed.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' DisplayAlerts is off so the delete goes ahead without Excel's confirmation
                ' prompt.
                Try
                    ' The sheet is looked up by its current name first; if that lookup fails, the
                    ' reference taken when the sheet was created is used instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(objTempSheet.Name).delete
                Catch ex As Exception
                    objTempSheet.delete
                End Try
                ' Alerts are turned back on only after the scratch sheet has been removed.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' If any formatting or date step throws, this ends the progress bar and turns
                ' alerts back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        End Try
    End Sub

End Class
