' Exports inventory transactions month by month across a financial year that starts in April, and
' can then merge the monthly results into one sorted sheet. Monthly_InvTransaction checks the year
' and shows a month-picker dialog. For each month flagged "Yes", it sets the shared StartingYear,
' EndingYear and Monthly_ShtName fields, then calls Monthly_All_InventoryTransaction, Del_EmpCol
' and EmpRow and saves the workbook. Each month's label is collected in TotalSht so that, when
' consolidation is requested, the combined sheet can be sorted on column A and the first row of
' each month highlighted. Excel alerts and screen updating are switched off for the run and turned
' back on before the form closes.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each month block and each later stage sits in its own Try with an empty Catch. An exception
    ''' in one month is swallowed and the next month still runs.
    ''' </summary>
    Private Sub Monthly_InvTransaction()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        GFName = "Monthly_Inventory"
        Opt_Monthly = "Day Book"

        ' Only blank or whitespace-only text is rejected here; non-numeric year text passes this
        ' check.
        If Trim(Txt_FinYear.Text) = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        '----------------------------------
        'For Select_Month
        '----------------------------------
        EndProgressBar()
        Try
            ' The dialog is modal, so the Mon_* flags and Mon_Cancel below are read only after it
            ' has closed.
            Dim obj As New Frm_DB_Monthly
            obj.ShowDialog()
        Catch ex As Exception
        End Try

        Try
            ' When the flag is "Yes", the form closes and the Excel settings are restored before
            ' returning, so no month is exported.
            If Mon_Cancel = "Yes" Then
                Me.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try
        '----------------------------------
        STartProgressBar()
        ' The list is emptied so that labels from an earlier run are not searched for and
        ' highlighted during consolidation.
        TotalSht.Clear()
        Try
            If Mon_Apr = "Yes" Then
                ' This label, not the sheet name, is what the consolidation step later searches
                ' for in column A.
                TotalSht.Add("Month_Apr")
                StartAprProgress()
                ' Dates are built as dd-MMM-yyyy text. April to December use the entered year
                ' as-is, so 2023 gives "01-Apr-2023" to "30-Apr-2023".
                StartingYear = "01-Apr-" & Txt_FinYear.Text & ""
                EndingYear = "30-Apr-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_April"
                ' In every month block this call comes after StartingYear, EndingYear and
                ' Monthly_ShtName are assigned, and before Del_EmpCol and EmpRow.
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                ' Saving after each month keeps the months already finished on disk even if a
                ' later month throws.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_May = "Yes" Then
                TotalSht.Add("Month_May")
                StartMayProgress()
                StartingYear = "01-May-" & Txt_FinYear.Text & ""
                EndingYear = "31-May-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_May"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()


            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_June = "Yes" Then
                TotalSht.Add("Month_June")
                StartJunProgress()
                StartingYear = "01-Jun-" & Txt_FinYear.Text & ""
                EndingYear = "30-Jun-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_June"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_July = "Yes" Then
                TotalSht.Add("Month_Jul")
                StartJulProgress()
                StartingYear = "01-Jul-" & Txt_FinYear.Text & ""
                EndingYear = "31-Jul-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_July"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Aug = "Yes" Then
                TotalSht.Add("Month_Aug")
                StartAugProgress()
                StartingYear = "01-Aug-" & Txt_FinYear.Text & ""
                EndingYear = "31-Aug-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Aug"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Sep = "Yes" Then
                TotalSht.Add("Month_Sep")
                StartSepProgress()
                StartingYear = "01-Sep-" & Txt_FinYear.Text & ""
                EndingYear = "30-Sep-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Sep"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Oct = "Yes" Then
                TotalSht.Add("Month_Oct")
                StartOctProgress()
                StartingYear = "01-Oct-" & Txt_FinYear.Text & ""
                EndingYear = "31-Oct-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Oct"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Nov = "Yes" Then
                TotalSht.Add("Month_Nov")
                StartNovProgress()
                StartingYear = "01-Nov-" & Txt_FinYear.Text & ""
                EndingYear = "30-Nov-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Nov"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Dec = "Yes" Then
                TotalSht.Add("Month_Dec")
                StartDecProgress()
                StartingYear = "01-Dec-" & Txt_FinYear.Text & ""
                EndingYear = "31-Dec-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Dec"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Jan = "Yes" Then
                TotalSht.Add("Month_Jan")
                StartJanProgress()
                ' January to March fall in the next calendar year. Txt_FinYear.Text + 1 converts
                ' the text to a number, so "2023" yields "01-Jan-2024". Non-numeric text throws
                ' here and the empty Catch skips the month.
                StartingYear = "01-Jan-" & Txt_FinYear.Text + 1 & ""
                EndingYear = "31-Jan-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_Jan"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Feb = "Yes" Then
                TotalSht.Add("Month_Feb")
                StartFebProgress()
                StartingYear = "01-Feb-" & Txt_FinYear.Text + 1 & ""
                ' DaysInMonth picks the last day of February for the following year. Entering 2023
                ' checks 2024 and gives "29-Feb-2024"; entering 2022 checks 2023 and gives
                ' "28-Feb-2023".
                EndingYear = DateTime.DaysInMonth(CInt(Txt_FinYear.Text + 1), 2) & "-Feb-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_Feb"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            If Mon_Mar = "Yes" Then
                TotalSht.Add("Month_Mar")
                StartMarProgress()
                StartingYear = "01-Mar-" & Txt_FinYear.Text + 1 & ""
                EndingYear = "31-Mar-" & Txt_FinYear.Text + 1 & ""
                ' The sheet name here is "Mon_March" while the label added above is "Month_Mar";
                ' only the label is used by the highlighting search.
                Monthly_ShtName = "Mon_March"
                Monthly_All_InventoryTransaction()
                Del_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()

            End If
        Catch ex As Exception
        End Try
        Try
            ' This runs whether or not consolidation is requested, on whichever sheet is active
            ' after the last selected month.
            EmpRow()
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
        Catch ex As Exception
        End Try


        Try
            If Mon_Consolidate = "Yes" Then
                ' Consolidation starts from a saved workbook. The sheet that is active once
                ' LoadAppendFiles returns is the one sorted below.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                STartProgressBar()

                LoadAppendFiles()
                Dim ShtName As String
                ShtName = Nothing
                ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Try

                Catch ex As Exception
                End Try
                ' Existing sort keys are cleared first so that column A is the only key when Apply
                ' runs.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2"), _
                                  SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtName).Sort
                    ' The sort covers the whole sheet with Header set to xlYes, so row 1 stays in
                    ' place. The remaining rows are ordered ascending by column A, which brings
                    ' each month's rows together.
                    .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                    .Header = XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = XlSortMethod.xlPinYin
                    .Apply()
                End With
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception
        End Try

        Try

            If Mon_Consolidate = "Yes" Then
                Globals.ThisAddIn.Application.Range("A2").Select()
                ' The selection runs from A2 to the last used cell as reported by SpecialCells,
                ' leaving the header row untouched.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.ActiveCell.SpecialCells(XlCellType.xlCellTypeLastCell)).Select()


                ' Removing all fill first means that only the month-start highlights set in the
                ' loop below remain.
                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlNone
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With


                'Search Find
                '==============
                Dim Idx As Integer
                ' Labels are visited in the order they were added, April through March, but only
                ' for the months that were selected.
                For Idx = 0 To TotalSht.Count - 1
                    Dim Strs As String
                    Strs = Nothing
                    Strs = TotalSht(Idx).ToString()
                    Globals.ThisAddIn.Application.Columns("A:A").Select()
                    ' Because the sheet is sorted by column A, the first cell containing a month
                    ' label marks where that month starts. The search is partial and
                    ' case-insensitive. If a label is not found, Find returns Nothing, and that
                    ' month is skipped without highlighting.
                    Dim Found As Object = Globals.ThisAddIn.Application.Selection.Find(What:=Strs & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlPart, _
                          SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False)
                    If Found IsNot Nothing Then
                        Found.Select()
                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = XlPattern.xlPatternSolid
                            .PatternColorIndex = XlPattern.xlPatternAutomatic
                            .Color = 16751001
                            .TintAndShade = 0
                            .PatternTintAndShade = 0
                        End With
                    End If
                    ' Reselecting A2 resets the active cell, so each Find begins from the same
                    ' anchor rather than from the previous month's hit.
                    Globals.ThisAddIn.Application.Range("A2").Select()
                Next


                Globals.ThisAddIn.Application.Cells(1, 1).Select()

            End If
        Catch ex As Exception
        End Try

        Try
            If Mon_Consolidate = "Yes" Then
                ' The extra formatting for the merged sheet runs only when consolidation was
                ' requested.
                Excel_FormattingCode4Append()
            End If
        Catch ex As Exception
        End Try

        ' On the normal path, the progress bar is ended and the form closed before Excel alerts
        ' and screen updating are turned back on.
        EndProgressBar()
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
