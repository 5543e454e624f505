' Runs the OK button of a sales register form inside an Excel add-in, producing either one report
' or a set of month-by-month reports and optionally exporting the month sheets. On the "Input" tab
' it hands off to SalesBasic. On the "MonthWise" tab it first shows Frm_VouchersMonthly as a
' dialog, then for each entry in GlobalVariable1.Ary_Vch_MonthList it writes the shared MonthName,
' Month_StartDate and Month_EndDate values and calls one of two report routines, chosen by whether
' any ledger is checked. When every month succeeds and the save-location flag is "True", the
' sheets named in GlobalVariable1.Ary_SelectedMonthNames are moved as a group into a new workbook
' that is saved as .xlsx. Excel alerts and screen updating stay off for the whole run and are
' restored in Finally.
Imports Microsoft.Office.Interop

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The selected tab's Name decides the path. A tab named anything other than "Input" or
    ''' "MonthWise" runs no report, but it still reaches EndProgressBar and Close, so the form shuts
    ''' either way once the Try finishes without an escaped error.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        ' Turned off before any report runs so that Excel raises no prompts and does not repaint
        ' while sheets are built, selected and moved. Both settings are switched back on in the
        ' Finally below.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Any exception that the inner handlers do not catch jumps straight to Finally. That skips
        ' EndProgressBar and Close, so the form stays open while the Excel settings are still
        ' restored.
        Try
        '''''''''''''''GSTR - 1 Reports
        If TabControl1.SelectedTab.Name = "Input" Then
            ' The Input tab produces a single report through SalesBasic. None of the month date
            ' fields, and none of the move-and-save steps below, are touched on this path.
            SalesBasic()

        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then
            ' Emptied before the month dialog so that names left from an earlier run cannot be
            ' picked up by the sheet selection further down, which reads this list by position.
            GlobalVariable1.Ary_SelectedMonthNames.Clear()
            ' Any error from showing or disposing the month dialog is swallowed. The loop then
            ' still runs with whatever GlobalVariable1.Ary_Vch_MonthList holds at that point.
            Try
                Dim Frm As New Frm_VouchersMonthly
                Frm.ShowDialog()
                Frm.Dispose()
            Catch ex As Exception

            End Try
            ' An error in any month stops the remaining months and is reported. The save step
            ' below is then skipped.
            Dim monthFailed As Boolean = False
            Try
                ' Months run in the order of Ary_Vch_MonthList. Each pass overwrites the shared
                ' MonthName, Month_StartDate and Month_EndDate before the report routine for that
                ' pass is called.
                For i = 0 To GlobalVariable1.Ary_Vch_MonthList.Count - 1
                    MonthName = GlobalVariable1.Ary_Vch_MonthList(i).ToString()
                    ' Dates are built as dd/MM/yyyy text. April through December take Mon_Year and
                    ' January through March take MonEndYear, so the months span an April-to-March
                    ' year. For example, Mon_Year "2023" and MonEndYear "2024" give April as
                    ' 01/04/2023 to 30/04/2023 and January as 01/01/2024 to 31/01/2024. A name
                    ' matching none of the twelve leaves both dates as the previous pass set them.
                    If MonthName = "AllVch_April" Then
                        Month_StartDate = "01/04/" & Mon_Year & ""
                        Month_EndDate = "30/04/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_May" Then
                        Month_StartDate = "01/05/" & Mon_Year & ""
                        Month_EndDate = "31/05/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_June" Then
                        Month_StartDate = "01/06/" & Mon_Year & ""
                        Month_EndDate = "30/06/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_July" Then
                        Month_StartDate = "01/07/" & Mon_Year & ""
                        Month_EndDate = "31/07/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_August" Then
                        Month_StartDate = "01/08/" & Mon_Year & ""
                        Month_EndDate = "31/08/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_September" Then
                        Month_StartDate = "01/09/" & Mon_Year & ""
                        Month_EndDate = "30/09/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_October" Then
                        Month_StartDate = "01/10/" & Mon_Year & ""
                        Month_EndDate = "31/10/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_November" Then
                        Month_StartDate = "01/11/" & Mon_Year & ""
                        Month_EndDate = "30/11/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_December" Then
                        Month_StartDate = "01/12/" & Mon_Year & ""
                        Month_EndDate = "31/12/" & Mon_Year & ""
                    ElseIf MonthName = "AllVch_January" Then
                        ' From January through March the year switches to MonEndYear, the second
                        ' year of the range.
                        Month_StartDate = "01/01/" & MonEndYear & ""
                        Month_EndDate = "31/01/" & MonEndYear & ""
                    ElseIf MonthName = "AllVch_February" Then
                        Month_StartDate = "01/02/" & MonEndYear & ""
                        ' February's last day is computed rather than fixed. With MonEndYear
                        ' "2024", DaysInMonth(2024, 2) returns 29 and the end date becomes
                        ' "29/02/2024", while "2023" gives "28/02/2023". CInt throws if MonEndYear
                        ' is not numeric, and the Catch below turns that into a failed run.
                        Month_EndDate = DateTime.DaysInMonth(CInt(MonEndYear), 2) & "/02/" & MonEndYear & ""
                    ElseIf MonthName = "AllVch_March" Then
                        Month_StartDate = "01/03/" & MonEndYear & ""
                        Month_EndDate = "31/03/" & MonEndYear & ""
                    End If
                    ' With no ledger ticked in Chk_SelectLedger1, the month goes to
                    ' SalesVouchers_MonthlyReports. Ticking at least one sends it to
                    ' SalesVouchers_MonthlyLedgerWise instead. The test is made again on every
                    ' pass.
                    If Chk_SelectLedger1.CheckedItems.Count = 0 Then
                        SalesVouchers_MonthlyReports()
                    Else
                        SalesVouchers_MonthlyLedgerWise()
                    End If
                Next
            Catch ex As Exception
                monthFailed = True
                ' Only ex.Message is shown, with an information icon, and the month that failed is
                ' not named. After the message, the handler carries on to EndProgressBar and
                ' Close.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ' The flag is compared with the string "True" rather than tested as a Boolean, so any
            ' other text skips the export even when every month succeeded.
            If Not monthFailed AndAlso GlobalVariable1.Vch_WrkbkSaveLocationStatus = "True" Then

                '' Excel Sheet Start ''
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim count As Integer = 0
                ' The count comes from Ary_Vch_MonthList, but the sheet names come from
                ' Ary_SelectedMonthNames. That second list must therefore hold at least count
                ' names, or the indexing below throws. Such an exception is not caught by any
                ' inner handler and goes straight to Finally.
                count = GlobalVariable1.Ary_Vch_MonthList.Count

                ' Each case lists names 0 through count-1 explicitly. A count of 0 or above 12
                ' matches no case, so nothing is moved and SaveAs saves whatever workbook is
                ' active.
                Select Case count
                    Case 1
                        ' Selecting the named sheets together groups them. Activating the first
                        ' one then makes it the active sheet of that group before Move.
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                       Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        ' Move with no Before or After argument sends the sheets into a new
                        ' workbook, which becomes the ActiveWorkbook that SaveAs writes below. The
                        ' source workbook no longer holds these sheets.
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                       Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0)}).Move()

                    ' Same select, activate and move steps as case 1, with two names in one array
                    ' so both sheets land together in a single new workbook.
                    Case 2
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1)}).Move()

                    Case 3
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1), GlobalVariable1.Ary_SelectedMonthNames(2)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1), GlobalVariable1.Ary_SelectedMonthNames(2)}).Move()

                    Case 4
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3)}).Move()

                    Case 5
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4)}).Move()

                    Case 6
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5)}).Move()

                    Case 7
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6)}).Move()

                    Case 8
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7)}).Move()

                    Case 9
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7),
                                             GlobalVariable1.Ary_SelectedMonthNames(8)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7),
                                             GlobalVariable1.Ary_SelectedMonthNames(8)}).Move()

                    Case 10
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7),
                                             GlobalVariable1.Ary_SelectedMonthNames(8), GlobalVariable1.Ary_SelectedMonthNames(9)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7),
                                             GlobalVariable1.Ary_SelectedMonthNames(8), GlobalVariable1.Ary_SelectedMonthNames(9)}).Move()


                    Case 11
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7),
                                             GlobalVariable1.Ary_SelectedMonthNames(8), GlobalVariable1.Ary_SelectedMonthNames(9),
                                             GlobalVariable1.Ary_SelectedMonthNames(10)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7),
                                             GlobalVariable1.Ary_SelectedMonthNames(8), GlobalVariable1.Ary_SelectedMonthNames(9),
                                             GlobalVariable1.Ary_SelectedMonthNames(10)}).Move()


                    ' Twelve is the largest case, matching a full April-to-March run of twelve
                    ' months.
                    Case 12
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7),
                                             GlobalVariable1.Ary_SelectedMonthNames(8), GlobalVariable1.Ary_SelectedMonthNames(9),
                                             GlobalVariable1.Ary_SelectedMonthNames(10), GlobalVariable1.Ary_SelectedMonthNames(11)}).Select()
                        Globals.ThisAddIn.Application.Sheets(GlobalVariable1.Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.
                        Sheets(New String() {GlobalVariable1.Ary_SelectedMonthNames(0), GlobalVariable1.Ary_SelectedMonthNames(1),
                                             GlobalVariable1.Ary_SelectedMonthNames(2), GlobalVariable1.Ary_SelectedMonthNames(3),
                                             GlobalVariable1.Ary_SelectedMonthNames(4), GlobalVariable1.Ary_SelectedMonthNames(5),
                                             GlobalVariable1.Ary_SelectedMonthNames(6), GlobalVariable1.Ary_SelectedMonthNames(7),
                                             GlobalVariable1.Ary_SelectedMonthNames(8), GlobalVariable1.Ary_SelectedMonthNames(9),
                                             GlobalVariable1.Ary_SelectedMonthNames(10), GlobalVariable1.Ary_SelectedMonthNames(11)}).Move()

                End Select

                ' Select Case End

                ChDir(GlobalVariable1.Vch_WrkbkSaveLocation)
                ' ChDir just before this sets the current directory to the save folder. The file
                ' path is the folder, a backslash, the name and ".xlsx", so folder "Reports" and
                ' name "Sales" give "Reports\Sales.xlsx". The format is xlOpenXMLWorkbook,
                ' CreateBackup is False and the access mode is unchanged. The three empty slots
                ' leave the password, write-reservation password and read-only recommendation at
                ' their defaults.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(GlobalVariable1.Vch_WrkbkSaveLocation & "\" & GlobalVariable1.Vch_WrkbkName & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False, Excel.XlSaveAsAccessMode.xlNoChange)

            End If

        End If

        ' Reached on every tab, including after a month error has been reported, because that
        ' Catch does not rethrow. Only an error outside the inner handlers skips this call and
        ' Close.
        GlobalVariable1.EndProgressBar()
        ' Closing the form happens inside the Try, so the Finally below still restores alerts and
        ' screen updating afterwards.
        Close()

        Finally
        ' Restores the settings turned off at the start. These lines run even if an error
        ' escaped the steps above.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
