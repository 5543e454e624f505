' Builds one ledger-transactions sheet per selected month of a financial year that starts in
' April, inside the active Excel workbook. It first checks the year box and copies the checked
' group, ledger and consolidation entries into the shared lists GrpSel, LedSel and ConSel. It then
' shows Frm_DB_Monthly and reads the Mon_* flags once the dialog closes. For each month flagged
' "Yes", it sets the shared StartingYear, EndingYear and Monthly_ShtName values, calls
' Monthly_LedgerWiseTransactions and the cleanup routines, then saves, sorts and filters the
' sheet. If consolidation is chosen, it calls LoadAppendFiles and shades cells, then deletes
' Sheet1, can build an index sheet, saves and closes the form.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Partial Public Class Frm_BillWiseTrans


    '*****
    Private Sub MonthlyTab_Code()

        ' Excel prompts and screen redraws are switched off before any work. The cancel branch
        ' below switches both back on before it returns.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim Frm As Frm_DB_Monthly

        ' This is assigned before any validation, so it keeps this value even when the method
        ' exits early on bad input.
        Opt_Monthly = "Day Book"

        ' Only a blank or all-space year is rejected here. The text is used as typed in the date
        ' strings, so "2023" gives "01-Apr-2023".
        If Trim(Txt_FinYear.Text) = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        'Group Wise
        For i As Integer = 0 To Chk_Grpledger1.Items.Count - 1
            ' Checked group names are added to GrpSel in list order. The list is tested for
            ' emptiness only when group mode is selected.
            If Chk_Grpledger1.GetItemChecked(i) = True Then
                GrpSel.Add(Chk_Grpledger1.Items(i).ToString)
            End If
        Next
        ' "And" evaluates both sides here. The message appears only when group mode is on and
        ' nothing is checked; in ledger mode, zero checked groups is accepted.
        If Rb_Group1.Checked = True And GrpSel.Count = 0 Then
            MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        'ledger Wise
        For i As Integer = 0 To Chk_SelectLedger1.Items.Count - 1
            ' Checked ledger names go to LedSel the same way, and the list is tested only when
            ' ledger mode is selected.
            If Chk_SelectLedger1.GetItemChecked(i) = True Then
                LedSel.Add(Chk_SelectLedger1.Items(i).ToString)
            End If
        Next
        If Rb_Ledger1.Checked = True And LedSel.Count = 0 Then
            MessageBox.Show("Please select Ledger name to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        'Consolidate Ledger
        For i As Integer = 0 To Chlb_Conledger1.Items.Count - 1
            ' ConSel has no emptiness check, so an empty consolidation selection does not stop the
            ' run.
            If Chlb_Conledger1.GetItemChecked(i) = True Then
                ConSel.Add(Chlb_Conledger1.Items(i).ToString)
            End If
        Next

        ' The progress bar is ended before the modal dialog opens. It starts again only after the
        ' cancel flag has been checked.
        GlobalVariable1.EndProgressBar()
        '*****  start monthly dialog
        Try
            ' Any exception raised while creating or showing the dialog is swallowed. The run then
            ' continues with whatever Mon_* values are already set.
            Frm = New Frm_DB_Monthly
            Frm.ShowDialog()
            Frm.Dispose()
        Catch ex As Exception : End Try

        Try
            ' When Mon_Cancel is "Yes", the form closes and prompts and screen updating are
            ' restored. No month sheets are produced.
            If Mon_Cancel = "Yes" Then
                Me.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception : End Try
        '*****

        GlobalVariable1.STartProgressBar()

        ' TotalSht is cleared on each run and then receives one "Month_xxx" label per selected
        ' month, in April-to-March order. The consolidation pass later searches column A for these
        ' labels.
        TotalSht.Clear()

        ' Every month block has this same shape inside its own Try. An exception skips the rest of
        ' that month, including its EndProgressBar call, but later months still run. With year
        ' 2023, April covers "01-Apr-2023" to "30-Apr-2023".
        Try 'ip1
            If Mon_Apr = "Yes" Then
                TotalSht.Add("Month_Apr")

                GlobalVariable1.StartAprProgress()

                StartingYear = "01-Apr-" & Txt_FinYear.Text & ""
                EndingYear = "30-Apr-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_April"

                ' StartingYear, EndingYear and Monthly_ShtName are the only shared values changed
                ' just before this call. The three cleanup calls that follow always run in this
                ' fixed order.
                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                ' Saving after each month keeps a finished month on disk even if a later month
                ' block fails.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                ' With only A1 selected, the AutoFilter call below acts on the data region around
                ' A1 of the active sheet. If that sheet already has a filter, Excel's AutoFilter
                ' toggles it off instead.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                ' A sorting failure is swallowed on its own, so filtering and recording the sheet
                ' name still happen.
                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                ' The sheet is recorded unless ShtReadyToAddStatus is exactly "No". This method
                ' never sets that flag, so its value comes from the calls above or from earlier
                ' state.
                If ShtReadyToAddStatus = "No" Then
                Else
                    ' The recorded name belongs to whichever sheet is active after sorting, so it
                    ' depends on the earlier steps leaving that month's sheet active.
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip1

        Try 'ip2
            If Mon_May = "Yes" Then
                TotalSht.Add("Month_May")

                GlobalVariable1.StartMayProgress()

                StartingYear = "01-May-" & Txt_FinYear.Text & ""
                ' May ends on day 31, so year 2023 gives "01-May-2023" to "31-May-2023".
                EndingYear = "31-May-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_May"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip2

        Try 'ip3
            If Mon_June = "Yes" Then
                TotalSht.Add("Month_June")

                GlobalVariable1.StartJunProgress()

                StartingYear = "01-Jun-" & Txt_FinYear.Text & ""
                ' June is a 30-day month, so the range ends on "30-Jun-" plus the year text.
                EndingYear = "30-Jun-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_June"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip3

        Try 'ip4
            If Mon_July = "Yes" Then
                TotalSht.Add("Month_Jul")

                GlobalVariable1.StartJulProgress()

                StartingYear = "01-Jul-" & Txt_FinYear.Text & ""
                ' July through December reuse the year text unchanged, because they fall in the
                ' same calendar year as the April start.
                EndingYear = "31-Jul-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_July"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()


                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip4

        Try 'ip5
            If Mon_Aug = "Yes" Then
                TotalSht.Add("Month_Aug")

                GlobalVariable1.StartAugProgress()

                StartingYear = "01-Aug-" & Txt_FinYear.Text & ""
                EndingYear = "31-Aug-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Aug"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip5 

        Try 'ip6
            If Mon_Sep = "Yes" Then
                TotalSht.Add("Month_Sep")

                GlobalVariable1.StartSepProgress()

                StartingYear = "01-Sep-" & Txt_FinYear.Text & ""
                EndingYear = "30-Sep-" & Txt_FinYear.Text & ""
                ' September ends on day 30. Its sheet name, "Mon_Sep", differs from its label,
                ' "Month_Sep", so sheet names and TotalSht labels are separate strings.
                Monthly_ShtName = "Mon_Sep"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip6


        Try 'ip7
            If Mon_Oct = "Yes" Then

                TotalSht.Add("Month_Oct")
                GlobalVariable1.StartOctProgress()
                StartingYear = "01-Oct-" & Txt_FinYear.Text & ""
                EndingYear = "31-Oct-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Oct"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip7


        Try 'ip8
            If Mon_Nov = "Yes" Then

                TotalSht.Add("Month_Nov")
                GlobalVariable1.StartNovProgress()

                StartingYear = "01-Nov-" & Txt_FinYear.Text & ""
                EndingYear = "30-Nov-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Nov"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip8


        Try 'ip9
            If Mon_Dec = "Yes" Then

                TotalSht.Add("Month_Dec")
                GlobalVariable1.StartDecProgress()

                StartingYear = "01-Dec-" & Txt_FinYear.Text & ""
                EndingYear = "31-Dec-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Dec"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip9

        Try 'ip10
            If Mon_Jan = "Yes" Then
                TotalSht.Add("Month_Jan")
                GlobalVariable1.StartJanProgress()

                ' January to March belong to the next calendar year. "2023" + 1 converts the text
                ' to a number and gives 2024, so the range is "01-Jan-2024" to "31-Jan-2024".
                ' Non-numeric text throws here, and the Catch skips the month.
                StartingYear = "01-Jan-" & Txt_FinYear.Text + 1 & ""
                EndingYear = "31-Jan-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_Jan"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip10


        Try 'ip11
            If Mon_Feb = "Yes" Then

                TotalSht.Add("Month_Feb")
                GlobalVariable1.StartFebProgress()

                StartingYear = "01-Feb-" & Txt_FinYear.Text + 1 & ""
                ' This picks the last day of February with the Gregorian leap rule applied to year
                ' + 1. For 2023, 2024 divides by 4 but not by 100, giving "29-Feb-2024". For 2099,
                ' 2100 divides by 100 but not by 400, giving "28". For 2399, 2400 divides by 400,
                ' giving "29".
                EndingYear = If((Txt_FinYear.Text + 1) Mod 4 = 0 And ((Txt_FinYear.Text + 1) Mod 100 <> 0 Or (Txt_FinYear.Text + 1) Mod 400 = 0), "29", "28") & "-Feb-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_Feb"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip11

        Try 'ip12
            If Mon_Mar = "Yes" Then

                TotalSht.Add("Month_Mar")
                GlobalVariable1.StartMarProgress()

                StartingYear = "01-Mar-" & Txt_FinYear.Text + 1 & ""
                EndingYear = "31-Mar-" & Txt_FinYear.Text + 1 & ""
                ' March uses the sheet name "Mon_March" with the label "Month_Mar". Only the label
                ' is searched for in the consolidation pass.
                Monthly_ShtName = "Mon_March"

                Monthly_LedgerWiseTransactions()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()

                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Try : SortingBasedOnColumns() : Catch ex As Exception : End Try

                Globals.ThisAddIn.Application.Selection.AutoFilter()

                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                GlobalVariable1.EndProgressBar()
            End If
        Catch ex As Exception : End Try 'ip12

        Try
            ' After the last month, EmpRow runs once more and column widths are fitted on the
            ' active sheet, which is the last month processed.
            EmpRow()
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
        Catch ex As Exception
        End Try

        '*****consolidating monthly sheets.
        Try
            ' Consolidation runs only when Mon_Consolidate is "Yes". The workbook is saved before
            ' LoadAppendFiles so that all month sheets are on disk first.
            If Mon_Consolidate = "Yes" Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()

                GlobalVariable1.STartProgressBar()
                LoadAppendFiles()

                '*******
                Try
                    ' Each Ary_SelectedCells entry is used as an A1-style address on whichever
                    ' sheet LoadAppendFiles leaves active. One invalid address ends the loop
                    ' through the Catch, so later addresses stay unshaded.
                    For v As Integer = 0 To Ary_SelectedCells.Count - 1
                        Dim Indx1 As String = Ary_SelectedCells(v).ToString
                        Globals.ThisAddIn.Application.ActiveSheet.Range("" & Indx1 & "").Select()
                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = Excel.Constants.xlSolid
                            .PatternColorIndex = Excel.Constants.xlAutomatic
                            .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                            ' TintAndShade ranges from -1 to 1, and positive values lighten. About
                            ' 0.6 gives a pale version of theme accent 1.
                            .TintAndShade = 0.599993896298105
                            .PatternTintAndShade = 0
                        End With
                    Next
                Catch ex As Exception : End Try

                ' Copy mode is cleared, then every column on the sheet is auto-fitted, before the
                ' sheet is saved again.
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Cells.Select()
                Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                GlobalVariable1.EndProgressBar()
            End If

        Catch ex As Exception : End Try 'cm2

        '***1 to 1 Account

        Try
            ' This second consolidation pass first clears the fill from A2 to the last used cell.
            ' That also removes the shading just applied to any selected cells in that area,
            ' leaving row 1 untouched. Only after the clear are the month labels marked, so this
            ' order must be kept.
            If Mon_Consolidate = "Yes" Then
                Globals.ThisAddIn.Application.Range("A2").Select()
                ' SpecialCells with xlCellTypeLastCell extends the selection from A2 to the
                ' bottom-right used cell of the sheet.
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.ActiveCell.SpecialCells(Excel.XlCellType.xlCellTypeLastCell)).Select()

                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlNone
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With

                ' The labels are visited in the same April-to-March order in which they were added
                ' to TotalSht.
                For q As Integer = 0 To TotalSht.Count - 1
                    Dim MonSht As String = Nothing
                    MonSht = TotalSht(q).ToString

                    Globals.ThisAddIn.Application.Columns("A:A").Select()
                    ' Only the first cell in column A whose formula text contains the label is
                    ' marked, with no regard to case. If no cell matches, that month is skipped
                    ' and the months after it are still marked.
                    Dim Found As Object = Globals.ThisAddIn.Application.Selection.Find(What:=MonSht, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt _
                        :=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, _
                        SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, _
                        SearchFormat:=False)
                    If Found IsNot Nothing Then
                        Found.Select()
                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = Excel.XlPattern.xlPatternSolid
                            .PatternColorIndex = Excel.XlPattern.xlPatternAutomatic
                            .Color = 16751001
                            .TintAndShade = 0
                            .PatternTintAndShade = 0
                        End With
                    End If
                    ' Reselecting A2 resets the ActiveCell that Find uses as its After cell. Each
                    ' label's search therefore starts below A2, wraps around the column, and
                    ' checks A2 last.
                    Globals.ThisAddIn.Application.Range("A2").Select()
                Next q

                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            End If
        Catch ex As Exception : End Try

        Try
            ' Alerts are switched off again so Excel does not ask to confirm the deletion. If no
            ' sheet named Sheet1 exists, the error is swallowed.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete
        Catch ex As Exception : End Try

        Try
            ' The index sheet is built only when the option is checked and the active sheet is not
            ' named Sheet1.
            If Chk_IndexSheet1.Checked = True Then
                Dim SName As String = Nothing
                SName = Globals.ThisAddIn.Application.ActiveSheet.Name
                If SName = "Sheet1" Then
                Else
                    IndexSheet()
                End If
            End If
            ' The workbook is saved whether or not an index sheet was built. A failure in
            ' IndexSheet skips this save.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception
        End Try
        ' The progress bar is ended and the form closed on every path that reaches this point,
        ' even when every month block failed.
        GlobalVariable1.EndProgressBar()

        Me.Close()

    End Sub   '*****
End Class
