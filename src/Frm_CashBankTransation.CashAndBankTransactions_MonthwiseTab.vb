' Builds a workbook of cash and bank transactions split by month. It first checks that a financial
' year has been entered and shows a month-selection dialog, then reads Mon_Cancel and one Yes/No
' flag per month. For each flagged month, April of FinYearStarting through March of FinYearEnding,
' it sets the shared StartingYear, EndingYear and Monthly_ShtName fields and runs the same
' extract, tidy and save sequence. TotalSht and DB_MonthWiseShtNames collect month labels and
' sheet names for the consolidation and index steps that follow. At the end it deletes a sheet
' named Sheet1, optionally builds an index sheet, saves, and restores Excel's alert and
' screen-updating settings.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel

Imports Newtonsoft.Json
Imports System.Drawing.Imaging

Partial Public Class Frm_CashBankTransation
    Inherits Form

    ''' <summary>
    ''' Runs every month pass in a fixed order, so sheets are produced April first and March last.
    ''' Almost each stage has its own Try with an empty Catch, so a failure in one month or stage is
    ''' silently skipped and the rest still run.
    ''' </summary>
    Private Sub CashAndBankTransactions_MonthwiseTab()

        ' Alerts and redraw are switched off so sheet creation, deletion and the many Select calls
        ' neither prompt nor flicker. Both early exits and the end of the method switch them back
        ' on.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False


        ' Trim makes a text box holding only spaces count as empty, so the run stops before any
        ' dialog or sheet work.
        If Trim(Txt_FinYear_MW_CashBank.Text) = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Try

            ' The dialog is modal, so the month flags are read only after it closes. Any exception
            ' it throws is ignored and the run carries on with whatever flag values are present.
            Dim FrmOpnDBLinkage As New Frm_DB_Monthly
            FrmOpnDBLinkage.ShowDialog()
        Catch ex As Exception

        End Try

        Try
            ' A "Yes" here closes this form and restores Excel's settings without producing any
            ' sheets.
            If Mon_Cancel = "Yes" Then
                Me.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try


        ' TotalSht is emptied so that it lists only the months processed in this run. The heading
        ' search in the consolidation step relies on exactly that list.
        STartProgressBar()
        TotalSht.Clear()

        'Mon_April_CashBank

        Try
            ' Each month block follows the same pattern. It records a label, starts its progress
            ' display, and sets the date range and sheet name. It then calls
            ' CashAndBankTransactions_MW, which takes no arguments, so those fields must be
            ' assigned before the call. After that it tidies empty columns and rows, saves, and
            ' toggles AutoFilter from A1 of the active sheet. An exception anywhere in a block
            ' skips the rest of that block, including its EndProgressBar, and moves on to the next
            ' month.
            If Mon_Apr = "Yes" Then
                TotalSht.Add("Month_Apr")
                StartAprProgress()
                ' Dates are built as dd-MMM-yyyy text. With FinYearStarting "2023" this gives
                ' "01-Apr-2023" to "30-Apr-2023". April to December all use the starting year.
                StartingYear = "01-Apr-" & FinYearStarting & "" ' "01-04-2023"
                EndingYear = "30-Apr-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_April_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                ' Saving after every month keeps the months already finished on disk, even if a
                ' later month fails.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                ' When ShtReadyToAddStatus is "No", the active sheet is left out of
                ' DB_MonthWiseShtNames. Any other value adds the name of whatever sheet is active
                ' after the tidy steps.
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        'Mon_May_CashBank

        Try
            If Mon_May = "Yes" Then
                TotalSht.Add("Month_May")
                StartMayProgress()
                StartingYear = "01-May-" & FinYearStarting & ""
                EndingYear = "31-May-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_May_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_June_CashBank

        Try
            If Mon_June = "Yes" Then
                TotalSht.Add("Month_June")
                StartJunProgress()
                StartingYear = "01-Jun-" & FinYearStarting & ""
                EndingYear = "30-Jun-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_June_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_July_CashBank

        Try
            If Mon_July = "Yes" Then
                TotalSht.Add("Month_Jul")
                StartJulProgress()
                StartingYear = "01-Jul-" & FinYearStarting & ""
                EndingYear = "31-Jul-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_July_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_Aug_CashBank

        Try
            If Mon_Aug = "Yes" Then
                TotalSht.Add("Month_Aug")
                StartAugProgress()
                StartingYear = "01-Aug-" & FinYearStarting & ""
                EndingYear = "31-Aug-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Aug_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_Sep_CashBank

        Try
            If Mon_Sep = "Yes" Then
                TotalSht.Add("Month_Sep")
                StartSepProgress()
                StartingYear = "01-Sep-" & FinYearStarting & ""
                EndingYear = "30-Sep-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Sep_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_Oct_CashBank

        Try
            If Mon_Oct = "Yes" Then
                TotalSht.Add("Month_Oct")
                StartOctProgress()
                StartingYear = "01-Oct-" & FinYearStarting & ""
                EndingYear = "31-Oct-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Oct_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_Nov_CashBank

        Try
            If Mon_Nov = "Yes" Then
                TotalSht.Add("Month_Nov")
                StartNovProgress()
                StartingYear = "01-Nov-" & FinYearStarting & ""
                EndingYear = "30-Nov-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Nov_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_Dec_CashBank

        Try
            If Mon_Dec = "Yes" Then
                TotalSht.Add("Month_Dec")
                StartDecProgress()
                StartingYear = "01-Dec-" & FinYearStarting & ""
                EndingYear = "31-Dec-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Dec_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_Jan_CashBank

        Try
            If Mon_Jan = "Yes" Then
                TotalSht.Add("Month_Jan")
                StartJanProgress()
                ' January to March fall in the second calendar year of the financial year, so they
                ' use FinYearEnding. With "2024" this gives "01-Jan-2024" to "31-Jan-2024".
                StartingYear = "01-Jan-" & FinYearEnding & ""
                EndingYear = "31-Jan-" & FinYearEnding & ""
                Monthly_ShtName = "Mon_Jan_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        ' Mon_Feb_CashBank

        Try
            If Mon_Feb = "Yes" Then
                TotalSht.Add("Month_Feb")
                StartFebProgress()
                StartingYear = "01-Feb-" & FinYearEnding & ""
                ' February defaults to the 28th and moves to the 29th only in a leap year. The
                ' numeric check and the 1 to 9999 range keep Date.IsLeapYear from throwing an
                ' ArgumentOutOfRangeException. For example, "2024" gives "29-Feb-2024", "2023"
                ' keeps "28-Feb-2023", and non-numeric text keeps the 28th.
                EndingYear = "28-Feb-" & FinYearEnding & ""
                If IsNumeric(FinYearEnding) AndAlso CDbl(FinYearEnding) >= 1 AndAlso CDbl(FinYearEnding) <= 9999 AndAlso Date.IsLeapYear(CInt(FinYearEnding)) Then
                    EndingYear = "29-Feb-" & FinYearEnding & ""
                End If
                Monthly_ShtName = "Mon_Feb_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        ' Mon_March_CashBank

        Try
            If Mon_Mar = "Yes" Then
                TotalSht.Add("Month_Mar")
                StartMarProgress()
                StartingYear = "01-Mar-" & FinYearEnding & ""
                EndingYear = "31-Mar-" & FinYearEnding & ""
                Monthly_ShtName = "Mon_March_CashBank"
                CashAndBankTransactions_MW()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            ' After the last month, empty rows are tidied and the columns autofitted on whichever
            ' sheet is now active. A1 is then selected so the sheet opens at its top.
            EmpRow()
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
        Catch ex As Exception

        End Try


        'consolidated sheet

        Try
            ' Consolidation saves the monthly work first, then restarts the progress display
            ' before LoadAppendFiles runs.
            If Mon_Consolidate = "Yes" Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                STartProgressBar()
                LoadAppendFiles()

                Dim BlueBkgrndColorOfDataSheet As String
                Try
                    ' Each entry in Ary_SelectedCells is used as a range address on the active
                    ' sheet and filled with a light Accent1 tint. The Try wraps the whole loop, so
                    ' the first address that fails ends the shading of all later entries.
                    For i As Integer = 0 To Ary_SelectedCells.Count - 1
                        BlueBkgrndColorOfDataSheet = Ary_SelectedCells(i).ToString
                        Globals.ThisAddIn.Application.ActiveSheet.Range(BlueBkgrndColorOfDataSheet).Select()

                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = Excel.Constants.xlSolid
                            .PatternColorIndex = Excel.Constants.xlAutomatic
                            .ThemeColor = XlThemeColor.xlThemeColorAccent1
                            .TintAndShade = 0.599993896298105
                            .PatternTintAndShade = 0
                        End With
                    Next
                Catch ex As Exception

                End Try


                ' Setting CutCopyMode to False cancels any pending copy marquee. The whole sheet
                ' is then autofitted and saved, and the selection returns to A1.
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Cells.Select()
                Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If

        Catch ex As Exception

        End Try

        'Index sheet with blank cells

        Try
            If Mon_Consolidate = "Yes" Then

                ' Selects everything from A2 down to the sheet's last used cell and clears its
                ' fill. Row 1 keeps its formatting.
                Globals.ThisAddIn.Application.Range("A2").Select()
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.ActiveCell.SpecialCells(XlCellType.xlCellTypeLastCell)).Select()

                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlNone
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With


                ' For each label in TotalSht, such as "Month_Apr", column A is searched for a cell
                ' containing that text. The search is a partial, case-insensitive match on
                ' formulas, and the matching cell gets a fixed fill colour. If a label is not
                ' found, Find returns Nothing, and the Select call throws into the outer Catch.
                ' That ends highlighting for the remaining labels.
                For j As Integer = 0 To TotalSht.Count - 1

                    Dim IndexHeadingOfEachMonth As String = Nothing
                    IndexHeadingOfEachMonth = TotalSht(j).ToString
                    Globals.ThisAddIn.Application.Columns("A:A").Select()

                    Globals.ThisAddIn.Application.Selection.Find(What:=IndexHeadingOfEachMonth, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn _
                   :=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows _
                   , SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = XlPattern.xlPatternSolid
                        .PatternColorIndex = XlPattern.xlPatternAutomatic
                        .Color = 16751001
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With
                    ' The selection goes back to A2 before the next label, because Find starts
                    ' searching after the active cell.
                    Globals.ThisAddIn.Application.Range("A2").Select()
                Next


                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            End If
        Catch EX As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Alerts are switched off again so the delete does not ask for confirmation. If no
            ' sheet named Sheet1 exists, the error is ignored.
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()

        Catch ex As Exception

        End Try

        Try

            ' The index sheet is built only when the box is ticked and the active sheet is not
            ' Sheet1. That covers the case where the delete above failed and Sheet1 is still
            ' active.
            If Chk_IndexSheet.Checked = True Then
                Dim LastTabIndex As String = Nothing
                LastTabIndex = Globals.ThisAddIn.Application.ActiveSheet.Name
                If LastTabIndex = "Sheet1" Then
                Else
                    IndexSheet()
                End If
            End If
            ' The workbook is saved whether or not an index sheet was added.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception

        End Try

        ' Closes the progress display opened at the start or by the consolidation step, then
        ' returns alerts and screen updating to Excel's normal state.
        EndProgressBar()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
