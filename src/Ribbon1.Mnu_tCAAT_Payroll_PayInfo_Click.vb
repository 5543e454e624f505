' Imports pay head master data from Tally into a new worksheet when a ribbon menu item is clicked.
' The handler checks CrushTally after calling TallyCrush, saves a never-saved workbook, and asks
' the user to confirm. It then opens an ADO connection through a Tally ODBC DSN, runs a SELECT
' over PayHead with fixed column aliases, and loads the recordset into a QueryTable on a newly
' added sheet. After loading, it rewrites the headers, turns flag columns into Yes/No, formats the
' numeric columns and replaces an empty result with a notice. Excel's ScreenUpdating and
' DisplayAlerts are off during the work and restored on each exit, and a usage event is sent only
' when the handler reaches its end.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Imports Microsoft.Office.Tools.Ribbon
Imports stdole
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' Runs on the Mnu_TCAAT_Salary click. Each early Exit Sub first restores DisplayAlerts and
    ''' ScreenUpdating, because both are application-wide Excel settings and would otherwise stay
    ''' off after the handler returns.
    ''' </summary>
    Private Sub Mnu_tCAAT_Payroll_PayInfo_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_Salary.Click
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            ' TallyCrush sets the shared CrushTally value. When that value comes back as "Yes",
            ' the import is abandoned before any workbook is saved or changed.
            TallyCrush()
            If CrushTally = "Yes" Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim ActwbkPathss As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' A FullName without a backslash or forward slash means the workbook has never been saved. It is
                ' then saved as .xlsx under the user's TemporaryFiles folder. The date-and-time
                ' suffix keeps repeated saves from reusing a name, and any save error
                ' is ignored.
                Dim values As Boolean = ActwbkPathss.Contains("\") Or ActwbkPathss.Contains("/")
                If values = True Then

                Else
                    Dim FNamessss As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & FNamessss & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, , , , False)
                End If
            Catch ex As Exception

            End Try
            ' The confirmation is asked after the save above, so declining the import still leaves
            ' a previously unsaved workbook saved under TemporaryFiles.
            Dim ImportingConfirmationMsg As MsgBoxResult = MessageBox.Show("Do you want to import ""Salary details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If ImportingConfirmationMsg = MsgBoxResult.Yes Then
            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            ' Both settings are switched off again here, so their state before the long import
            ' does not depend on which branches ran above.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                Dim Fields As String = Nothing
                Dim Fromm As String = Nothing

                ' Each alias becomes a header that is written again in row 1 below, in the same
                ' position: Name is column 1 (A) and Altered By is column 32 (AF). Adding,
                ' removing or reordering fields shifts every later column. The header writes, the
                ' flag columns 15 to 18 and the letter ranges used for alignment and number style
                ' must then change to match.
                Fields = "$Name,$Address,$TaxType as [Tax Type],$PayType as [Pay Type],$PayslipName as [Payslip Name],$AttendanceType as [Attendance Type],$LeaveType as [Leave Type],$CalculationPeriod as [Calculation Period],$RoundingMethod as [Rounding Method],$ComputationType as [Computation Type],$CalculationType as [Calculation Type],$ITNature as [IT Nature],$ITComponent as [IT Component],$ServiceCategory as [Service Category],$IsCostCentresOn as [Is Cost Center On],$ShowinPayslip as [Show In Payslip],$UseForGratuity as [Use For Gratuity],$IsTDSProjected as [Is TDS Projected],$CalculationBasis as [Calculation Basis],$RoundingLimit as [Rounding Limit],$OpeningBalance as [Opening Balance],$_ClosingBalance as [Closing Balance],$_PrimaryGroup as [Primary Group],$_OnAccountValue as [On Account Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$CreatedOn as [Created On],$CreatedBy as [Created By],$AlteredOn as [Altered On],$AlteredBy as [Altered By]"
                Fromm = "PayHead"
                ' Each exit path after this point, including the error handlers, calls
                ' EndProgressBar so the progress display does not stay open.
                STartProgressBar()

                Dim QT As QueryTable
                Dim CnX = Nothing, RsX = Nothing
                Try
                    ' IntPtr.Size is the pointer size of the running Excel process. A 32-bit host
                    ' therefore opens the TallyODBC_9000 DSN and a 64-bit host opens
                    ' TallyODBC64_9000, matching the ODBC driver bitness to the process. Any
                    ' failure to open is reported to the user as Tally not being open.
                    If IntPtr.Size = 4 Then
                        CnX = CreateObject("ADODB.Connection")
                        CnX.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        CnX = CreateObject("ADODB.Connection")
                        CnX.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim rn As Integer = 1
                Try
                    RsX = CreateObject("ADODB.Recordset")
                    ' Cursor location 3 is ADO's client-side cursor, so the full result set is
                    ' fetched to the client before the recordset is handed to the QueryTable.
                    RsX.CursorLocation = 3
                    ' With Fromm set to PayHead, the statement reads Select <field list> from
                    ' PayHead. If the query fails, the already open connection is closed before
                    ' leaving. The open failure above has no connection to close.
                    RsX.Open("Select " + Fields + " from  " + Fromm + " ", CnX, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    CnX.Close()
                    CnX = Nothing
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' GFName and the ALg and ActivityLog globals set below are shared state used by
                ' the activity-log code. They are filled in before TCAAT_AddTo_Table(1) so the
                ' logged entry carries this run's function name, workbook, sheet and path.
                GFName = "Salary Info"
                Try
                    ' No log entry is added when TCAAT_Rerun_Status is "Yes". Otherwise each value
                    ' is captured in its own Try, so one value that cannot be read, such as the
                    ' active sheet name, leaves that global unchanged without stopping the others
                    ' or the import.
                    If TCAAT_Rerun_Status = "Yes" Then
                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "Salary Info"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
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

                        ALgReintFld = "Salary"
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try
                ' Sheets.Add inserts a sheet and makes it active. Every later ActiveSheet, Cells
                ' and Selection reference in this handler depends on that new sheet staying
                ' active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming throws if the workbook already has a sheet with this name, for
                    ' example on a second import into the same workbook. The fallback then appends
                    ' the current millisecond, giving a name such as Mst_SalaryInfo_457.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_SalaryInfo"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_SalaryInfo" & "_" & Now.Millisecond
                End Try
                Try
                    GlobalVariable1.Delimiters()

                Catch ex As Exception

                End Try
                Try
                    ' The open recordset is passed as the QueryTable connection with A1 as the
                    ' destination, and Refresh copies its rows into the sheet. The data must
                    ' therefore be pulled here, before the Finally block closes the recordset and
                    ' connection.
                    QT = CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RsX, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), QueryTable)
                    cDs = New DataSet
                    QT.Refresh()
                Finally
                    ' This Finally runs whether Refresh succeeds or throws. If Refresh throws, the
                    ' error then reaches the outermost inner handler, which ends the progress bar
                    ' and shows the exception text.
                    RsX.Close()
                    CnX.Close()
                    CnX = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Row 1 is selected from A1 to the last filled cell on the right, and any $ in
                    ' it is removed. The explicit writes that follow then set all 32 header
                    ' titles, so row 1 matches the aliases in Fields position by position.
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                  MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Address"

                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Tax Type"

                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Pay Type"

                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Payslip Name"

                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Attendance Type"

                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Leave Type"

                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Calculation Period"

                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Rounding Method"

                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Computation Type"

                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Calculation Type"

                    Globals.ThisAddIn.Application.Cells(1, 12).value = "IT Nature"

                    Globals.ThisAddIn.Application.Cells(1, 13).value = "IT Component"

                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Service Category"

                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Is Cost Center On"

                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Show In Payslip"

                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Use For Gratuity"

                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Is TDS Projected"

                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Calculation Basis"

                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Rounding Limit"

                    Globals.ThisAddIn.Application.Cells(1, 21).value = "Opening Balance"

                    Globals.ThisAddIn.Application.Cells(1, 22).value = "Closing Balance"

                    Globals.ThisAddIn.Application.Cells(1, 23).value = "Primary Group"

                    Globals.ThisAddIn.Application.Cells(1, 24).value = "On Account Value"

                    Globals.ThisAddIn.Application.Cells(1, 25).value = "This Year Balance"

                    Globals.ThisAddIn.Application.Cells(1, 26).value = "Previous Year Balance"

                    Globals.ThisAddIn.Application.Cells(1, 27).value = "This Quarter Balance"

                    Globals.ThisAddIn.Application.Cells(1, 28).value = "Previous Quarter Balance"

                    Globals.ThisAddIn.Application.Cells(1, 29).value = "Created On"

                    Globals.ThisAddIn.Application.Cells(1, 30).value = "Created By"

                    Globals.ThisAddIn.Application.Cells(1, 31).value = "Altered On"

                    Globals.ThisAddIn.Application.Cells(1, 32).value = "Altered By"


                    ' Columns 15 to 18 (Is Cost Center On, Show In Payslip, Use For Gratuity, Is
                    ' TDS Projected) hold flags, and each range runs from row 2 down to the last
                    ' filled cell. The replacement order matters: "-1" must be replaced first,
                    ' because replacing "1" first would turn -1 into -Yes. Traced through, -1
                    ' becomes Yes, 1 becomes Yes and 0 becomes No.
                    Globals.ThisAddIn.Application.Cells(2, 15).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                  MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    'column 16


                    Globals.ThisAddIn.Application.Cells(2, 16).select()
                    ' The same three-step flag conversion is applied to column 16, Show In
                    ' Payslip, keeping the "-1" replacement first.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(2, 17).select()
                    ' The flag conversion is repeated for column 17, Use For Gratuity.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                  MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)



                    Globals.ThisAddIn.Application.Cells(2, 18).select()
                    ' The flag conversion is repeated for column 18, Is TDS Projected, the last
                    ' flag column in the field list.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                    MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                    ' Autofit runs once here and again after row 1 is bolded, because the bold
                    ' header text is wider than before.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Row 2 is selected before FreezePanes is set, so the split falls below row 1
                    ' and the headers stay visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' Right alignment is applied to the numeric columns by letter. S:V covers
                        ' Calculation Basis to Closing Balance, X:AC covers On Account Value to
                        ' Created On, and AE is Altered On. W (Primary Group) and the text columns
                        ' stay left-aligned as set above.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("S2:V2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("X2:AC2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("AE2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("U:V").EntireColumn.Select
                        ' The Comma style is applied only to the balance columns: U:V for Opening
                        ' and Closing Balance, and X:AB for On Account Value through Previous
                        ' Quarter Balance.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("X:AB").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try


                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter is applied with A1 selected, so Excel extends the filter over
                        ' the contiguous data region starting at the header row.
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception

                    End Try

                    Try
                        ' The shared GlobalVariable1 helpers run on the finished sheet. Each call
                        ' is wrapped so that a failure in one leaves the imported and formatted
                        ' data in place.
                        GlobalVariable1.HormoniseColName()
                    Catch ex As Exception

                    End Try

                    Try
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    Try
                        ' An empty import is detected when the first five cells of row 2 are all
                        ' empty, meaning no pay head rows were returned under the header. The
                        ' whole sheet is then cleared, headers included, and only the notice
                        ' remains in A1.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception

                    End Try
                    ' FreezeHeaderRow is not wrapped in its own Try. A failure here goes to the
                    ' handler below, which restores the settings without showing a message.
                    GlobalVariable1.FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                Catch ex As Exception
                    ' Formatting errors are swallowed here without a message. Execution then
                    ' continues to the lines after this block, which call EndProgressBar and
                    ' restore the settings a second time.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                End Try

                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
            Catch ex As Exception
                ' Errors not caught further in reach this handler, such as a failed Refresh or a
                ' failed Sheets.Add. The progress bar is closed, the settings are restored and the
                ' exception text is shown to the user.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' The settings are restored once more after both the success and error paths, so Excel
            ' is left with alerts and screen updating on in each case that reaches this point.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True

        Catch ex As Exception

        End Try
        Try
            ' The usage event runs on a thread-pool task that is not awaited, so the click returns
            ' without waiting for it. The surrounding Try only catches errors in starting the
            ' task, not errors inside Add_MixPanel. The three ribbon labels are read inside the
            ' lambda. Paths that leave through Exit Sub above never send this event.
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel("Employees - " & Mnu_TCAAT_Salary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Payroll.Label))
        Catch ex As Exception

        End Try
    End Sub

    End Class
