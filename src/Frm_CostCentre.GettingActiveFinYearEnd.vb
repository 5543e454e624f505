' Reads the company's details from Tally over ODBC, pours them into a temporary worksheet and
' pulls out the current financial year's end date for the cost-centre form. The work runs in a
' fixed order. It opens a connection and a recordset, adds a sheet, and binds a QueryTable to the
' recordset. Then it relabels the headers, transposes the table into label/value pairs, copies the
' year-end cell through the clipboard, and deletes the sheet. The date is stored in the form-level
' EndYear and EndDate1 and shown in Txt_EndingPeriod, Dtp_EndDate and Ext_EndDate. Excel alerts
' and screen updating stay off throughout and are switched back on in the Finally block, whatever
' path is taken.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles
Imports System
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Office.Tools.Excel
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Mixpanel
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_CostCentre
#Region "Getting Starting Period & End Period of company"

#Region "Getting Active Financial Year End"
    ''' <summary>
    ''' Takes no input and returns nothing: its only outputs are the EndYear and EndDate1 fields and
    ''' the three end-date controls. When Tally cannot be reached, the user sees a message and those
    ''' outputs keep their previous values.
    ''' </summary>
    Private Sub GettingActiveFinYearEnd()
        ' Turning alerts off lets the temporary sheet be deleted later without a confirmation
        ' prompt. Turning screen updating off hides the selection and paste steps below; both are
        ' restored in the Finally block at the bottom.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            Dim strFields As String = Nothing
            Dim strTables As String = Nothing
            ' There are 57 fields, and their order matters. Header cells 1 to 57 are overwritten
            ' by position further down, and the transposed row numbers used later (for example B47
            ' for This Year End Date) depend on this order, so adding or moving a field shifts all
            ' of them.
            strFields = "$StartingFrom as [Starting From],$BooksFrom as [Books From],$VatApplDate as [Vat Applicable Date],$Name,$BasicCompanyFormalName as [Company Name],$Address,$EMail,$StateName,$PINCode as [PIN],$PhoneNumber as [Phone Number],$CountryName as [Country],$VATPymtPeriod as [Vat Payment Period],$CSTPymtPeriod as [CST Payment Period],$STPymtPeriod as [ST Payment Period],$TDSPymtPeriod as [TDS Payment Period],$TCSPymtPeriod as [TCS Payment Period],$PFPymtPeriod as [PF Payment Period],$PTPymtPeriod as [PT Payment Period],$ESIPymtPeriod as [ESI Payment Period],$STRegNumber as [Service Tax Reg No],$STAssesseeCode as [Service Tax Assessee Code],$STOrgType as [Service Tax Entity Type],$STMajorService as [Service Tax Major Service],$STDivisionCode as [Service Tax Division Code],$STDivisionName as [Service Tax Division Name],$STRangeCode as [Service Tax Range Code],$STRangeName as [Service Tax Range Name],$STCommrtCode as [Service Tax Commrt Code],$STCommrtName as [Service Tax Commrt Name],$STPremisesCodeNo as [Service Tax Premises Code No],$VATDealerType as [VAT Dealer Type],$ConnectName as [Connect Name],$MobileNumbers as [Mobile Numbers],$CompanyNumber as [Company Number in Tally],$StatutoryVersion as [Statutory Version of Tally],$VATPymtDueDate as [VAT Payment Due Date],$CSTPymtDueDate as [CST Payment Due Date],$STPymtDueDate as [ST Payment Due Date],$TDSPymtDueDate as [TDS Payment Due Date],$TCSPymtDueDate as [TCS Payment Due Date],$PFPymtDueDate as [PF Payment Due Date],$PTPymtDueDate as [PT Payment Due Date],$ESIPymtDueDate as [ESI Payment Due Date],$UserAccountIds as [User Account Ids],$_DBName as [Database Name],$_ThisYearBeg as [This Year Begin Date],$_ThisYearEnd as [This Year End Date],$_PrevYearBeg as [Previous Year Begin Date],$_PrevYearEnd as [Previous Year End Date],$_ThisQuarterBeg as [This Quarter Begin Date],$_ThisQuarterEnd as [This Quarter End Date],$_PrevQuarterBeg as [Previous Quarter Begin Date],$_PrevQuarterEnd as [Previous Quarter End Date],$_Name,$_Address1,$_Address2,$_Address3"
            strTables = "StatCompanyOperations"
            Dim queryTable As QueryTable
            Dim tallyODBC As Object = Nothing
            Dim rs As Object = Nothing
            Dim i As Integer

            Try
                ' The pointer size shows whether the process is 32-bit (4) or 64-bit (8), and a
                ' different DSN is opened for each, since the ODBC driver must match the process
                ' bitness.
                If IntPtr.Size = 4 Then
                    tallyODBC = CreateObject("ADODB.Connection")
                    tallyODBC.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    tallyODBC = CreateObject("ADODB.Connection")
                    tallyODBC.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                System.Windows.Forms.MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            i = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient, so the recordset is buffered on the client. The Open
                ' arguments 1 and 3 are adOpenKeyset and adLockOptimistic.
                rs.CursorLocation = 3
                rs.Open("Select " + strFields + " from  " + strTables + " ", tallyODBC, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch
                If tallyODBC IsNot Nothing Then tallyODBC.Close()
                HttpReplace()
                EndProgressBar()
                System.Windows.Forms.MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
                Exit Sub
            End Try

            STartProgressBar()

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference,
            ' including the QueryTable destination, relies on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Dim endYearSheetName As String = "EndYear"
            ' Renaming fails if a sheet called EndYear already exists. The fallback appends the
            ' current millisecond, and the chosen name is kept so that the cleanup deletes this
            ' sheet and not the existing one.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = endYearSheetName
            Catch
                endYearSheetName = "EndYear_" + DateAndTime.Now.Millisecond.ToString()
                Globals.ThisAddIn.Application.ActiveSheet.Name = endYearSheetName
            End Try


            Try
                Delimiters()
            Catch
            End Try

            ' The recordset is bound to A1 of the active (new) sheet. The result is a header row
            ' plus one row per record returned by StatCompanyOperations.
            queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' Replaces the form-level cDs with an empty DataSet; nothing in this method fills it.
            cDs = New DataSet
            ' If the refresh fails, the connection is closed and the temporary sheet removed
            ' before the exception is rethrown. The rethrow lands in the outermost Catch, which
            ' ends the progress bar.
            Try
                queryTable.Refresh()
            Catch
                tallyODBC.Close()
                Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(endYearSheetName).Delete()
                Catch
                End Try
                Throw
            End Try
            ' The data now lives in the sheet, so the connection is no longer needed and is
            ' released here.
            tallyODBC.Close()
            tallyODBC = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Strips the $ prefix from the contiguous header cells in row 1. The headers are
                ' then rewritten by column number, so column n gets the label for the nth field in
                ' strFields.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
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
                Dim Lastrow As Integer
                ' UsedRange starts at A1, so Lastrow is the first empty row. For a header plus one
                ' data row, the used range is 2 rows and Lastrow is 3.
                Lastrow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count + 1

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' Extends the selection down and then right, so it covers the whole
                ' header-plus-data block that will be transposed.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Copy()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A" + Lastrow.ToString & "").Select()
                ' Pasting transposed at A{Lastrow} turns the 57 header cells into column A and
                ' each record into a column to its right. With Lastrow 3, the block lands in
                ' A3:B59.
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=XlPasteSpecialOperation.xlPasteSpecialOperationNone, SkipBlanks:=False, Transpose:=True)
                ' Deleting from row Lastrow-1 down to row 1 removes the original untransposed
                ' rows. Each deletion shifts the pasted block up by one, so with Lastrow 3 it ends
                ' in A1:B57, with labels in A and values in B.
                For i = Lastrow - 1 To 1 Step -1
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(i, 1).Entirerow.delete()
                Next
                ' The row numbers below are positions in the transposed layout. Rows 1–3 are the
                ' opening dates, 9 is PIN, 24, 26 and 28 are the Service Tax codes, 33–44 run from
                ' Mobile Numbers to User Account Ids, and 46–53 are the year and quarter dates.
                ' Their values are right-aligned, and a failure here only skips formatting.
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
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                With Globals.ThisAddIn.Application.ActiveWindow
                    ' Splitting after column 1 and freezing keeps the column A labels visible
                    ' while scrolling across value columns.
                    .SplitColumn = 1
                    .SplitRow = 0
                End With
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Any exception from these two helpers is swallowed, so the year-end
                    ' extraction below still runs.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' B47 holds the value for the 47th field, This Year End Date, once the table
                    ' is transposed. It is formatted as MMM-dd-yyyy before copying, so the
                    ' clipboard receives the date as displayed text in that pattern.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B47").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "MMM-dd-yyyy"
                    Globals.ThisAddIn.Application.Selection.Copy()
                Catch ex As Exception

                End Try
                Try
                    ' EndDate1 keeps the clipboard text exactly as copied, while EndYear is
                    ' reformatted below. If the copy above failed, the clipboard holds whatever
                    ' was on it before.
                    EndYear = System.Windows.Forms.Clipboard.GetText()
                    EndDate1 = EndYear
                    Try
                        ' CDate parses the copied text and Format rewrites it as dd-MM-yyyy. For
                        ' example, a cell showing Mar-31-2024 becomes 31-03-2024. If parsing
                        ' fails, the error is ignored and EndYear keeps the raw clipboard text.
                        EndYear = Format(CDate(EndYear), "dd-MM-yyyy")
                    Catch ex As Exception

                    End Try
                    ' The same string goes to all three end-date controls. Assigning text to the
                    ' date picker can throw for a string it cannot parse; the surrounding Catch
                    ' ignores that, and any controls not yet set are left unchanged.
                    Txt_EndingPeriod.Text = EndYear
                    Dtp_EndDate.Text = EndYear
                    Ext_EndDate.Text = EndYear
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try
                    ' The temporary sheet has served its purpose once the date is read.
                    ' DisplayAlerts is off, so Excel deletes it without a prompt; a failed delete
                    ' is ignored.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(endYearSheetName).Delete()
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End Try
    End Sub
#End Region
#End Region

End Class
