' Builds purchase register output in Excel when OK is clicked, with Excel alerts and screen redraw
' switched off for the run and switched back on in the Finally block on every exit path. The
' "Input" tab runs PurchaseBasic in a single call. The "MonthWise" tab first shows a month
' selection dialog. It then walks Ary_Vch_MonthList, setting Month_StartDate and Month_EndDate for
' each month before calling one of two report routines, neither of which takes arguments. When the
' save flag is "True", the sheets named in Ary_SelectedMonthNames then move as one group into a
' new workbook, which is saved as .xlsx under Vch_WrkbkSaveLocation and Vch_WrkbkName.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Chooses the branch by the selected tab's Name. Whatever the branch or outcome, the Finally
    ''' block ends the progress bar, closes this form and restores Excel's alert and redraw
    ''' settings.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Turning alerts off keeps Excel from stopping the run with prompts, such as the overwrite
        ' question SaveAs asks when the target file exists. Turning screen updating off stops
        ' Excel redrawing while sheets are built and moved. Both are set back to True at the end
        ' of the Finally block.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
        ' The match is exact and case sensitive. A tab with any other Name runs neither branch,
        ' but the Finally block still closes the form.
        If TabControl1.SelectedTab.Name = "Input" Then
            PurchaseBasic()
        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then
            ' Emptying the list before the dialog opens means the later sheet grouping can only
            ' see names added from this point on, not names left over from an earlier click.
            Ary_SelectedMonthNames.Clear()
            ' An exception raised while showing the dialog is swallowed. Processing then carries
            ' on with whatever Ary_Vch_MonthList and Ary_SelectedMonthNames hold at that moment.
            Try
                Dim SelectedMonths As New Frm_VouchersMonthly
                SelectedMonths.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here. If ShowDialog throws, this line is skipped and the empty Catch takes over.
                SelectedMonths.Dispose()
            Catch ex As Exception

            End Try
            ' Any exception in a month ends the loop for the remaining months. Its message is
            ' shown and the move and save step below is skipped.
            Try
                ' Months run in the order they appear in Ary_Vch_MonthList. If the list is empty,
                ' the loop body never runs, and the save step below is skipped as well because it
                ' also checks the count.
                For Na = 0 To Ary_Vch_MonthList.Count - 1
                    ' A value that matches none of the twelve names below leaves Month_StartDate
                    ' and Month_EndDate as they were, from the previous month or from before this
                    ' click. The report routine is still called for it.
                    MonthName = Ary_Vch_MonthList(Na).ToString

                    ' Dates are built as dd/MM/yyyy text. April to December take the year from
                    ' Mon_Year, and January to March take it from MonEndYear, so one list can
                    ' cover a year that runs from April to March. For example, with Mon_Year
                    ' "2023" and MonEndYear "2024", April becomes "01/04/2023" to "30/04/2023" and
                    ' January becomes "01/01/2024" to "31/01/2024".
                    If MonthName = "AllVch_April" Then
                        Month_StartDate = "01/04/" + Mon_Year + ""
                        Month_EndDate = "30/04/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_May" Then
                        Month_StartDate = "01/05/" + Mon_Year + ""
                        Month_EndDate = "31/05/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_June" Then
                        Month_StartDate = "01/06/" + Mon_Year + ""
                        Month_EndDate = "30/06/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_July" Then
                        Month_StartDate = "01/07/" + Mon_Year + ""
                        Month_EndDate = "31/07/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_August" Then
                        Month_StartDate = "01/08/" + Mon_Year + ""
                        Month_EndDate = "31/08/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_September" Then
                        Month_StartDate = "01/09/" + Mon_Year + ""
                        Month_EndDate = "30/09/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_October" Then
                        Month_StartDate = "01/10/" + Mon_Year + ""
                        Month_EndDate = "31/10/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_November" Then
                        Month_StartDate = "01/11/" + Mon_Year + ""
                        Month_EndDate = "30/11/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_December" Then
                        Month_StartDate = "01/12/" + Mon_Year + ""
                        Month_EndDate = "31/12/" + Mon_Year + ""
                    ElseIf MonthName = "AllVch_January" Then
                        ' January, February and March use & for joining while the months above use
                        ' +. Both give the same text when the year values are strings.
                        Month_StartDate = "01/01/" & MonEndYear & ""
                        Month_EndDate = "31/01/" & MonEndYear & ""
                    ElseIf MonthName = "AllVch_February" Then
                        Month_StartDate = "01/02/" & MonEndYear & ""
                        ' The day is chosen only by divisibility by 4. "2024" gives 2024 Mod 4 =
                        ' 0, so the end is "29/02/2024", while "2023" gives 3, so the end is
                        ' "28/02/2023". If MonEndYear is not numeric, CInt throws, and the Catch
                        ' below reports it and stops the loop.
                        Month_EndDate = If(CInt(MonEndYear) Mod 4 = 0, "29", "28") & "/02/" & MonEndYear & ""
                    ElseIf MonthName = "AllVch_March" Then
                        Month_StartDate = "01/03/" & MonEndYear & ""
                        Month_EndDate = "31/03/" & MonEndYear & ""
                    End If

                    ' With no ledger checked, the monthly report routine runs for the month. With
                    ' one or more ledgers checked, the ledger-wise routine runs. The checked count
                    ' does not change inside the loop, so every month goes down the same path.
                    If Chk_SelectLedger1.CheckedItems.Count = 0 Then
                        PurchaseVouchers_MonthlyReports()
                    Else
                        PurchaseVouchers_MonthlyLedgerWise()
                    End If
                Next
            Catch ex As Exception
                ' The exception text is shown with an Information icon. Exit Sub still passes
                ' through the Finally block, so the progress bar ends and the Excel settings are
                ' restored even on this path.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            ' The flag is held as text and compared with "True"; any other value skips both moving
            ' and saving, as does an empty month list.
            If Vch_WrkbkSaveLocationStatus = "True" AndAlso Ary_Vch_MonthList.Count > 0 Then
                ' Alerts are already off from the start of the handler. Setting them again just
                ' before Move and SaveAs keeps the overwrite prompt from appearing when the target
                ' file exists, so an existing file is replaced without asking.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim coutValue As Integer = 0
                ' The count comes from Ary_Vch_MonthList, but the sheet names are read from
                ' Ary_SelectedMonthNames. The two lists must therefore stay in step for the
                ' indexes used below to exist.
                coutValue = Ary_Vch_MonthList.Count

                ' The number of entries in Ary_Vch_MonthList decides how many sheets are grouped.
                ' A count above 12 matches no Case, so no sheet moves and the SaveAs below
                ' runs on the workbook that was already active.
                Select Case coutValue

                    Case 1
                        ' Selecting the month sheets as one group, making the first one active and
                        ' then calling Move with no Before or After puts the whole group into a
                        ' new workbook, which becomes the active workbook that SaveAs writes
                        ' below. Names are read from index 0 up to the count of Ary_Vch_MonthList,
                        ' so Ary_SelectedMonthNames must hold at least that many entries, each
                        ' naming an existing sheet. Otherwise this raises, and the Finally at the
                        ' end of this handler still ends the progress bar, closes the form and
                        ' restores alerts and screen updating.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0)}).Move()

                    ' Each later Case repeats the three steps of Case 1 (select, activate the
                    ' first sheet, move) with one more name. The name array is written out
                    ' separately for Select and for Move, so when a name changes, both lists in
                    ' the same Case must be edited together.
                    Case 2
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1)}).Move()

                    Case 3
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                        Ary_SelectedMonthNames(2)}).Move()

                    Case 4
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3)}).Move()

                    Case 5
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4)}).Move()


                    Case 6
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                                  Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                                  Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5)}).Move()

                    Case 7
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0),
                                                                            Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2),
                                                                            Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4),
                                                                            Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6)}).Move()

                    Case 8
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0),
                                                                            Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2),
                                                                            Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4),
                                                                            Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6),
                                                                            Ary_SelectedMonthNames(7)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7)}).Move()

                    Case 9
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0),
                                                                            Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2),
                                                                            Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4),
                                                                            Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6),
                                                                            Ary_SelectedMonthNames(7),
                                                                            Ary_SelectedMonthNames(8)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7),
                                                                            Ary_SelectedMonthNames(8)}).Move()

                    Case 10
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0),
                                                                            Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2),
                                                                            Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4),
                                                                            Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6),
                                                                            Ary_SelectedMonthNames(7),
                                                                            Ary_SelectedMonthNames(8),
                                                                            Ary_SelectedMonthNames(9)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7),
                                                                            Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9)}).Move()

                    Case 11
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0),
                                                                            Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2),
                                                                            Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4),
                                                                            Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6),
                                                                            Ary_SelectedMonthNames(7),
                                                                            Ary_SelectedMonthNames(8),
                                                                            Ary_SelectedMonthNames(9),
                                                                            Ary_SelectedMonthNames(10)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7),
                                                                            Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9),
                                                                            Ary_SelectedMonthNames(10)}).Move()
                    ' Twelve is the largest group handled, one sheet for each month from April to
                    ' March. With twelve entries, indexes 0 to 11 of Ary_SelectedMonthNames are
                    ' read twice each.
                    Case 12
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0),
                                                                            Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2),
                                                                            Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4),
                                                                            Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6),
                                                                            Ary_SelectedMonthNames(7),
                                                                            Ary_SelectedMonthNames(8),
                                                                            Ary_SelectedMonthNames(9),
                                                                            Ary_SelectedMonthNames(10),
                                                                            Ary_SelectedMonthNames(11)}).Select()
                        Globals.ThisAddIn.Application.Sheets(Ary_SelectedMonthNames(0)).Activate()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(New String() {Ary_SelectedMonthNames(0), Ary_SelectedMonthNames(1),
                                                                            Ary_SelectedMonthNames(2), Ary_SelectedMonthNames(3),
                                                                            Ary_SelectedMonthNames(4), Ary_SelectedMonthNames(5),
                                                                            Ary_SelectedMonthNames(6), Ary_SelectedMonthNames(7),
                                                                            Ary_SelectedMonthNames(8), Ary_SelectedMonthNames(9),
                                                                            Ary_SelectedMonthNames(10), Ary_SelectedMonthNames(11)}).Move()
                End Select

                ' ChDir changes the process's current directory to the save folder, and it throws
                ' if the folder does not exist. This step sits outside the inner Try/Catch, so
                ' such an error is not shown in a message box. It passes through the Finally block
                ' and then leaves the handler.
                ChDir(Vch_WrkbkSaveLocation)
                ' Saves whichever workbook is active: normally the new one created by the Move
                ' above, or the original workbook when no Case matched. For example, a location of
                ' "D:\Out" and a name of "Purchase" give "D:\Out\Purchase.xlsx". The file format
                ' xlOpenXMLWorkbook matches the .xlsx extension.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(Filename:=Vch_WrkbkSaveLocation + "\" + Vch_WrkbkName + ".xlsx", FileFormat:=Excel.XlFileFormat.xlOpenXMLWorkbook)
            End If
        End If
        Finally
        ' Runs on every path out of the Try, including the Exit Sub after an error and the case
        ' where neither tab name matched.
        EndProgressBar()
        ' The form closes after every click, whether the work succeeded or failed. Each run
        ' therefore needs the form to be opened again.
        Me.Close()
        ' Restores the two settings turned off at the start, so Excel shows its prompts and
        ' redraws the screen again after the handler ends.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
End Class
