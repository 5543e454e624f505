' Builds month-by-month bank transaction sheets in the active Excel workbook for a financial year
' that runs April to March. It can then merge them into one consolidated sheet with highlighted
' month labels, and it can add an index sheet. A modal month picker is shown first. Each month
' whose Mon_ flag equals "Yes" then sets the shared fields StartingYear, EndingYear and
' Monthly_ShtName, calls BankTransactions_MW, Del_EmpCol and EmpRow, and saves. Processed month
' labels go into TotalSht, which the consolidation stage reads back to find and colour month rows
' in column A. Excel alerts and screen updating are off for the run and are restored at the end or
' on cancel.
Imports Microsoft.Office.Interop

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    Private Sub BankTransactions_MonthwiseTab()

        ' Alerts are switched off so the repeated Save calls and the later sheet Delete run
        ' without confirmation prompts. Screen updating is off so the many Select calls do not
        ' redraw the workbook.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' The text box is only checked for being non-blank here. The month dates below are built
        ' from FinYearStarting and FinYearEnding, not from this text.
        If Trim(Txt_FinYear_MW1_Bank.Text) = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            ' The picker is shown modally, so no Mon_ flag is read until it closes. Dispose is
            ' called explicitly because a form shown with ShowDialog is hidden, not disposed, when
            ' it closes.
            Dim frmMonth As New Frm_DB_Monthly
            frmMonth.ShowDialog()
            frmMonth.Dispose()
        Catch ex As Exception

        End Try
        Try
            ' A cancelled picker closes this form and restores alerts and screen updating before
            ' leaving, so Excel is not left with both turned off.
            If Mon_Cancel = "Yes" Then
                Me.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        '-------------------------------------------------------------------------------------------------------------------
        STartProgressBar()
        '-------------------------------------------------------------------------------------------------------------------

        TotalSht.Clear()

        ' Each month below has its own Try block. An exception in one month is swallowed and the
        ' next month still runs. Months are handled in financial-year order, April first and March
        ' last.
        Try
            If Mon_Apr = "Yes" Then
                TotalSht.Add("Month_Apr")

                'Apr Progress
                StartAprProgress()

                ' April to December use FinYearStarting. For example, with FinYearStarting = 2023
                ' this gives the range "01-Apr-2023" to "30-Apr-2023". These fields and
                ' Monthly_ShtName are the per-month values set before BankTransactions_MW is
                ' called.
                StartingYear = "01-Apr-" & FinYearStarting & ""
                EndingYear = "30-Apr-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_April_Bank"

                'Add the Sheet 
                BankTransactions_MW()

                ' Del_EmpCol and EmpRow run on whatever sheet is active after BankTransactions_MW.
                ' The workbook is then saved after every month, so months already finished stay on
                ' disk if a later month fails.
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                ' AutoFilter is called with no arguments on A1, which toggles filter arrows on the
                ' data region around A1 of the active sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                ' The save and the filter toggle have already happened at this point. A "No"
                ' status only keeps the active sheet's name out of DB_MonthWiseShtNames.
                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipApr
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
' Both paths reach EndProgressBar, so the per-month progress display is closed whether or not the
' sheet name was recorded.
SkipApr:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try


        Try
            If Mon_May = "Yes" Then
                ' Same steps as April. The end date is fixed at day 31, and the label "Month_May"
                ' is added to TotalSht before any work is done, so it is kept even if the month
                ' fails later.
                TotalSht.Add("Month_May")

                'May Progress
                StartMayProgress()

                StartingYear = "01-May-" & FinYearStarting & ""
                EndingYear = "31-May-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_May_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipMay
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipMay:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try


        Try
            If Mon_June = "Yes" Then
                ' The label is "Month_June", while the July block uses the shorter "Month_Jul".
                ' The consolidation search matches these exact label texts.
                TotalSht.Add("Month_June")
                'June Progress
                StartJunProgress()

                StartingYear = "01-Jun-" & FinYearStarting & ""
                EndingYear = "30-Jun-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_June_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipJun
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipJun:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_July = "Yes" Then
                TotalSht.Add("Month_Jul")
                'July Progress
                StartJulProgress()

                ' Day 31 is written literally for each 31-day month. Only February computes its
                ' last day.
                StartingYear = "01-Jul-" & FinYearStarting & ""
                EndingYear = "31-Jul-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_July_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipJul
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipJul:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Aug = "Yes" Then
                TotalSht.Add("Month_Aug")
                'Aug Progress
                StartAugProgress()

                StartingYear = "01-Aug-" & FinYearStarting & ""
                EndingYear = "31-Aug-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Aug_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipAug
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipAug:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Sep = "Yes" Then
                TotalSht.Add("Month_Sep")
                'Sep Progress
                StartSepProgress()

                ' September, like April, June and November, ends on day 30.
                StartingYear = "01-Sep-" & FinYearStarting & ""
                EndingYear = "30-Sep-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Sep_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipSep
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipSep:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Oct = "Yes" Then
                TotalSht.Add("Month_Oct")
                'Oct Progress
                StartOctProgress()

                StartingYear = "01-Oct-" & FinYearStarting & ""
                EndingYear = "31-Oct-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Oct_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipOct
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipOct:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Nov = "Yes" Then
                TotalSht.Add("Month_Nov")
                'Nov Progress
                StartNovProgress()

                ' November is the last 30-day month built from FinYearStarting.
                StartingYear = "01-Nov-" & FinYearStarting & ""
                EndingYear = "30-Nov-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Nov_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipNov
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipNov:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Dec = "Yes" Then
                TotalSht.Add("Month_Dec")
                'Dec Progress
                StartDecProgress()

                ' December still uses FinYearStarting. It is the last month of the calendar year
                ' inside this financial year.
                StartingYear = "01-Dec-" & FinYearStarting & ""
                EndingYear = "31-Dec-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Dec_Bank"

                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipDec
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipDec:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Jan = "Yes" Then
                TotalSht.Add("Month_Jan")
                'Jan Progress
                StartJanProgress()

                ' January to March fall in the next calendar year, so their dates switch to
                ' FinYearEnding. For example, with FinYearEnding = 2024 this gives "01-Jan-2024"
                ' to "31-Jan-2024".
                StartingYear = "01-Jan-" & FinYearEnding & ""
                EndingYear = "31-Jan-" & FinYearEnding & ""
                Monthly_ShtName = "Mon_Jan_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipJan
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipJan:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Feb = "Yes" Then
                TotalSht.Add("Month_Feb")
                'Feb Progress
                StartFebProgress()

                StartingYear = "01-Feb-" & FinYearEnding & ""
                ' The last day of February comes from Date.DaysInMonth. With FinYearEnding = 2024
                ' it returns 29, giving "29-Feb-2024". With 2023 it returns 28. If FinYearEnding
                ' is not numeric, CInt throws and the Catch skips February entirely.
                EndingYear = Date.DaysInMonth(CInt(FinYearEnding), 2) & "-Feb-" & FinYearEnding & ""
                Monthly_ShtName = "Mon_Feb_Bank"

                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipFeb
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipFeb:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Mar = "Yes" Then
                TotalSht.Add("Month_Mar")
                'Mar Progress
                StartMarProgress()

                ' March closes the financial year on the 31st of FinYearEnding.
                StartingYear = "01-Mar-" & FinYearEnding & ""
                EndingYear = "31-Mar-" & FinYearEnding & ""
                Monthly_ShtName = "Mon_March_Bank"
                'Add the Sheet 
                BankTransactions_MW()

                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                    GoTo SkipMar
                End If

                'add to collection to change selection after change format(copy paste)
                DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
SkipMar:
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        'select cell A1

        Try

            ' This runs once more on whichever sheet is active after the last processed month,
            ' then autofits its columns and selects A1.
            EmpRow()
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select

        Catch ex As Exception

        End Try


        Try
            ' Consolidation runs only after every selected month has been built and saved. It
            ' opens a fresh progress display and closes it at the end of the block.
            If Mon_Consolidate = "Yes" Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                '-------------------------------------------------------------------------------------------------------------------
                STartProgressBar()
                '-------------------------------------------------------------------------------------------------------------------

                LoadAppendFiles()

                'Change color of header row
                Dim s1 As String
                Try
                    ' Each entry in Ary_SelectedCells is used as a range address string, and every
                    ' listed range gets a light tint of theme accent 1. An invalid address stops
                    ' the loop at that entry because the surrounding Catch ends it.
                    For j = 0 To Ary_SelectedCells.Count - 1
                        s1 = Ary_SelectedCells(j).ToString
                        Globals.ThisAddIn.Application.ActiveSheet.Range(s1 & "").Select()
                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = Excel.Constants.xlBoth
                            .PatternColorIndex = Excel.Constants.xlAutomatic
                            .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                            .TintAndShade = 0.599993896298105
                            .PatternTintAndShade = 0
                        End With
                    Next j
                Catch ex As Exception

                End Try
                ' Clears any pending cut or copy mode on the application before all cells are
                ' selected and columns are autofitted.
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Cells.Select
                'to Fit the Cell Size
                Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Consolidate = "Yes" Then
                ' Selects from A2 to the sheet's last used cell and removes its fill. Only the
                ' row-1 header keeps its colour, and the month cells coloured next are the only
                ' other filled cells.
                Globals.ThisAddIn.Application.Range("A2").Select()
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.ActiveCell.SpecialCells(Excel.XlCellType.xlCellTypeLastCell)).Select()

                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlNone
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With

                '------------------------------------------------------------------------------------
                For j = 0 To TotalSht.Count - 1
                    Dim col_letter As String = Nothing
                    col_letter = TotalSht(j).ToString
                    ' Column A is selected so that Selection.Find searches only column A. The
                    ' After argument uses the active cell, which is A2 on the first pass.
                    Globals.ThisAddIn.Application.Columns("A:A").Select
                    ' Searches column A for the month label stored in TotalSht, starting after A2
                    ' and wrapping round, so A2 is checked last. xlPart with MatchCase off also
                    ' matches longer text that contains the label. If the label is not found, Find
                    ' returns Nothing and that month is skipped.
                    Dim foundCell As Object = Globals.ThisAddIn.Application.Selection.Find(What:=col_letter & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False)
                    If foundCell IsNot Nothing Then
                        foundCell.Select()
                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = Excel.XlPattern.xlPatternSolid
                            .PatternColorIndex = Excel.XlPattern.xlPatternAutomatic
                            .Color = 16751001
                            .TintAndShade = 0
                            .PatternTintAndShade = 0
                        End With
                    End If

                    ' Selecting A2 again resets the active cell after a found cell was selected.
                    ' Each month's search therefore starts from the same point instead of from the
                    ' previous match.
                    Globals.ThisAddIn.Application.Range("A2").Select()


                Next

                ' Leaves the consolidated sheet scrolled to its top-left cell.
                Globals.ThisAddIn.Application.Cells(1, 1).Select

            End If
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Alerts are turned off again so the delete does not ask for confirmation. If there is
            ' no sheet named "Sheet1", the exception is ignored.
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
        Catch ex As Exception

        End Try

        Try
            ' The index sheet is built only when the active sheet is not "Sheet1". The empty
            ' branch skips it in that case. The workbook is saved whether or not the index was
            ' built.
            If Chk_IndexSheet.Checked = True Then
                Dim shtName As String = Nothing
                shtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                If shtName = "Sheet1" Then

                Else
                    IndexSheet()
                End If
            End If

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception

        End Try

        ' A final EndProgressBar closes any progress display still open, including the one started
        ' for consolidation.
        EndProgressBar()

        ' Restores the Excel settings turned off at the start, for the normal path that reaches
        ' the end.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
