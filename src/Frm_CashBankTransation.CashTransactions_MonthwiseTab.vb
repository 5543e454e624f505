' Builds month-wise cash transaction sheets in the active Excel workbook for a fiscal year running
' April to March, with one block per month. A modal dialog runs first. After it closes,
' module-level "Yes" flags decide what runs: Mon_Cancel, Mon_Apr through Mon_Mar, and
' Mon_Consolidate. Each selected month writes its date bounds and sheet name into shared fields,
' calls CashTransactions_MW and the follow-up routines, and saves. It then records its tag in
' TotalSht and, unless told not to, its sheet name in DB_MonthWiseShtNames. If consolidation is
' chosen, TotalSht later drives highlighting in column A. The run ends by deleting a sheet named
' Sheet1, optionally building an index sheet, and restoring Excel's alert and screen settings.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports WINCER_Tab
Imports System.Security.Cryptography
Imports System.Management
Imports Microsoft.Office.Core
Imports WINCER_GRD
Imports Mixpanel
Imports System.Net.Http

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns nothing. Its results are the generated sheets, the saved workbook, and the lists
    ''' TotalSht and DB_MonthWiseShtNames.
    ''' </summary>
    Private Sub CashTransactions_MonthwiseTab()
        ' Alerts and screen redraw stay off for the whole run, so saves and the sheet deletion do
        ' not prompt. They are switched back on only on the cancel path and at the very end.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Trim makes whitespace-only text count as blank, so such input stops the run before the
        ' dialog opens.
        If Trim(Txt_FinYear_MW2_Cash.Text) = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Try
            ' Any exception while creating or showing the dialog is swallowed, and the run
            ' continues with whatever flag values are current.
            Dim newmon As New Frm_DB_Monthly
            newmon.ShowDialog()
        Catch ex As Exception
        End Try
        Try
            ' Mon_Cancel is read only after the dialog has closed. "Yes" closes this form,
            ' restores Excel's settings and leaves before any sheet is touched.
            If Mon_Cancel = "Yes" Then
                Me.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        STartProgressBar()
        ' TotalSht is emptied so that month tags from an earlier run are not highlighted again
        ' during consolidation.
        TotalSht.Clear()
        Try
            ' Every month block has this same shape inside its own Try. A failure inside one month
            ' skips the rest of that month, including its EndProgressBar, but the following months
            ' still run.
            If Mon_Apr = "Yes" Then
                ' The tag is the text later searched for in column A, so changing a tag string
                ' changes which cells consolidation highlights.
                TotalSht.Add("Month_Apr")
                StartAprProgress()
                ' Bounds are day-month-year text. April to December take the year from
                ' FinYearStarting, and January to March take it from FinYearEnding. For a starting
                ' year Y, April gives "01-Apr-Y" to "30-Apr-Y".
                StartingYear = "01-Apr-" & FinYearStarting & ""
                EndingYear = "30-Apr-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_April_Cash"
                ' The month's bounds and sheet name are set in fields just before
                ' CashTransactions_MW, which takes no arguments, so these assignments must stay
                ' ahead of the call.
                CashTransactions_MW()
                Del_EmpCol()
                EmpRow()
                ' Saving after each month keeps finished months in the file even if a later month
                ' fails.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                ' AutoFilter with no arguments acts on A1 of whichever sheet the calls above left
                ' active. On a sheet that already has a filter, it toggles the filter off.
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                ' If ShtReadyToAddStatus, as left by the calls above, is "No", the active sheet is
                ' kept out of DB_MonthWiseShtNames. Any other value adds the sheet's name.
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try

        Try
            ' Same steps as April with May's bounds. Month lengths are fixed in the text: 31 days
            ' here, and 30 for June, September and November.
            If Mon_May = "Yes" Then
                TotalSht.Add("Month_May")
                StartMayProgress()
                StartingYear = "01-May-" & FinYearStarting & ""
                EndingYear = "31-May-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_May_Cash"
                CashTransactions_MW()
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
            If Mon_June = "Yes" Then
                TotalSht.Add("Month_June")
                StartJunProgress()
                StartingYear = "01-Jun-" & FinYearStarting & ""
                EndingYear = "30-Jun-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_June_Cash"
                CashTransactions_MW()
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
            If Mon_July = "Yes" Then
                TotalSht.Add("Month_Jul")
                StartJulProgress()
                StartingYear = "01-Jul-" & FinYearStarting & ""
                EndingYear = "31-Jul-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_July_Cash"
                CashTransactions_MW()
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
            If Mon_Aug = "Yes" Then
                TotalSht.Add("Month_Aug")
                StartAugProgress()
                StartingYear = "01-Aug-" & FinYearStarting & ""
                EndingYear = "31-Aug-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Aug_Cash"
                CashTransactions_MW()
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
            If Mon_Sep = "Yes" Then
                TotalSht.Add("Month_Sep")
                StartSepProgress()
                StartingYear = "01-Sep-" & FinYearStarting & ""
                EndingYear = "30-Sep-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Sep_Cash"
                CashTransactions_MW()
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
            If Mon_Oct = "Yes" Then
                TotalSht.Add("Month_Oct")
                StartOctProgress()
                StartingYear = "01-Oct-" & FinYearStarting & ""
                EndingYear = "31-Oct-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Oct_Cash"
                CashTransactions_MW()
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
            If Mon_Nov = "Yes" Then
                TotalSht.Add("Month_Nov")
                StartNovProgress()
                StartingYear = "01-Nov-" & FinYearStarting & ""
                EndingYear = "30-Nov-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Nov_Cash"
                CashTransactions_MW()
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
            If Mon_Dec = "Yes" Then
                TotalSht.Add("Month_Dec")
                StartDecProgress()
                StartingYear = "01-Dec-" & FinYearStarting & ""
                EndingYear = "31-Dec-" & FinYearStarting & ""
                Monthly_ShtName = "Mon_Dec_Cash"
                CashTransactions_MW()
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
            ' From January on, the year comes from FinYearEnding instead of FinYearStarting. The
            ' twelve blocks together therefore span April of the starting year to March of the
            ' ending year.
            If Mon_Jan = "Yes" Then
                TotalSht.Add("Month_Jan")
                StartJanProgress()
                StartingYear = "01-Jan-" & FinYearEnding & ""
                EndingYear = "31-Jan-" & FinYearEnding & ""
                Monthly_ShtName = "Mon_Jan_Cash"
                CashTransactions_MW()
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
            If Mon_Feb = "Yes" Then
                TotalSht.Add("Month_Feb")
                StartFebProgress()
                StartingYear = "01-Feb-" & FinYearEnding & ""
                ' February's last day is chosen by testing whether day 29 parses as a date. IsDate
                ' succeeds only in a leap year, giving "29-Feb-" there and "28-Feb-" otherwise.
                EndingYear = If(IsDate("29-Feb-" & FinYearEnding), "29-Feb-", "28-Feb-") & FinYearEnding & ""
                Monthly_ShtName = "Mon_Feb_Cash"
                CashTransactions_MW()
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
            ' The sheet left active by the last processed month is the one that the steps after
            ' the month blocks act on.
            If Mon_Mar = "Yes" Then
                TotalSht.Add("Month_Mar")
                StartMarProgress()
                StartingYear = "01-Mar-" & FinYearEnding & ""
                EndingYear = "31-Mar-" & FinYearEnding & ""
                Monthly_ShtName = "Mon_March_Cash"
                CashTransactions_MW()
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


        ' Runs EmpRow once more on whichever sheet is active, then fits its columns and returns
        ' the cursor to A1. Failures here are ignored.
        Try
            EmpRow()
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
        Catch ex As Exception
        End Try

        'consolidation
        Try
            ' Consolidation saves first, then calls LoadAppendFiles. The shading below works on
            ' whichever sheet is active after that call.
            If Mon_Consolidate = "Yes" Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                STartProgressBar()
                LoadAppendFiles()

                Try
                    Dim RowIndex As Integer
                    ' Each entry of Ary_SelectedCells is used as a range address string. An
                    ' invalid address ends this shading loop early through the inner Catch, while
                    ' the autofit and save after it still run.
                    For RowIndex = 0 To Ary_SelectedCells.Count - 1
                        Dim strXRange As String = Ary_SelectedCells(RowIndex).ToString
                        Globals.ThisAddIn.Application.ActiveSheet.Range("" + strXRange + "").Select()
                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = Excel.Constants.xlBoth
                            .PatternColorIndex = Excel.Constants.xlAutomatic
                            .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                            .TintAndShade = 0.599993896298105
                            .PatternTintAndShade = 0
                        End With
                    Next
                Catch ex As Exception
                End Try


                ' Clearing CutCopyMode drops any pending copy marquee before all cells are
                ' selected and every used column is autofitted.
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Cells.Select()
                Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Call EndProgressBar()
            End If
        Catch ex As Exception
        End Try

        'consolidation
        Try
            ' This second pass removes fill from A2 to the last used cell. Of the shading applied
            ' above, only what lies in row 1 remains, and the month tags are then colored on a
            ' cleared background.
            If Mon_Consolidate = "Yes" Then
                Globals.ThisAddIn.Application.Range("A2").Select()
                ' SpecialCells(xlCellTypeLastCell) gives the bottom-right cell of the used range,
                ' so the selection spans from A2 to the last used row and column.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.ActiveCell.SpecialCells(Excel.XlCellType.xlCellTypeLastCell)).Select()
                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlNone
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With

                Dim RowIndex As Integer
                ' Each tag in TotalSht, such as "Month_Apr", is searched for in column A. Only the
                ' first cell Find returns for a tag is colored.
                For RowIndex = 0 To TotalSht.Count - 1
                    Dim strXRange As String
                    strXRange = Nothing
                    strXRange = TotalSht(RowIndex).ToString

                    Globals.ThisAddIn.Application.Columns("A:A").Select()
                    ' The match is partial and case-insensitive, in column A, starting after the
                    ' active cell. If a tag is not found, Find returns Nothing and that tag is
                    ' skipped, so the remaining tags are still highlighted.
                    Dim foundCell As Object = Globals.ThisAddIn.Application.Selection.Find(What:=strXRange,
                        After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas,
                    LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows,
                        SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False,
                        SearchFormat:=False)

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
                    Globals.ThisAddIn.Application.Range("A2").Select()
                Next
                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            End If
        Catch ex As Exception
        End Try

        ' With alerts off, Delete removes a sheet named Sheet1 without a confirmation prompt. If
        ' no such sheet exists, the error is ignored.
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
        Catch ex As Exception
        End Try

        Try
            'index sheet
            If Chk_IndexSheet.Checked = True Then
                ' IndexSheet runs only when the checkbox is ticked and the active sheet is not
                ' named Sheet1. The save below runs whenever this block is reached without an
                ' error, whether the box is ticked or not.
                Dim ShtName As String = Nothing
                ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                If ShtName = "Sheet1" Then
                Else
                    IndexSheet()
                End If
            End If
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
        End Try

        ' The final EndProgressBar and the restoring of alerts and screen updating sit outside any
        ' Try. Because each block above swallows its own errors, these lines are reached after
        ' those blocks finish.
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

End Class
