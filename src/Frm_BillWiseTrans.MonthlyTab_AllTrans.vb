' Builds a day book sheet for each month the user ticks in a dialog, over an April-to-March
' financial year that begins in the year typed into Txt_FinYear. For each selected month the code
' sets shared fields: the month name, the date range as text and the sheet name. It then calls
' Monthly_AllTransaction and runs follow-up calls on the result. After that it saves, applies an
' autofilter and sorts. If more than one month sheet was recorded and consolidation was chosen, it
' appends the files, shades the listed cells and colours each month's tag in column A. Finally it
' deletes Sheet1, can build an index sheet, saves and closes the form.
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Reflection
Imports System.Net.Cache
Imports WINCER_PF.WINCER_PF
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar

Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every month block and later stage sits in its own Try with an empty Catch. A failure ends
    ''' only that stage, and the procedure carries on to the next month or step.
    ''' </summary>
    Private Sub MonthlyTab_AllTrans()

        ' Alerts are switched off so that the saves and the later Sheets.Delete run without Excel
        ' confirmation prompts. Screen updating is off so the many sheet edits are not redrawn one
        ' by one.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Sets a shared report-kind field before any month is processed, so the methods called
        ' below see it from the first month on.
        Opt_Monthly = "Day Book"

        ' A blank year stops the run before the month dialog opens. The year text is later used in
        ' date strings and in CInt and + 1 arithmetic.
        If Trim(Txt_FinYear.Text) = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Ends any running progress display so none is shown while the modal month dialog waits
        ' for the user.
        EndProgressBar()
        Try
            ' Mon_Cancel, the Mon_* month flags and Mon_Consolidate are read after this dialog
            ' closes, and they decide every later step. An exception from the dialog is swallowed
            ' and processing continues with whatever values those fields hold.
            Dim D As New Frm_DB_Monthly
            D.ShowDialog()
            D.Dispose()
        Catch ex As Exception

        End Try

        Try
            ' On cancel the form closes and Excel's alerts and screen updating are switched back
            ' on before returning, because this path skips the rest of the procedure.
            If Mon_Cancel = "Yes" Then
                Me.Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception

        End Try

        STartProgressBar()
        ' Clears the month tags left by a previous run. Each selected month adds one tag such as
        ' "Month_Apr", and the colouring loop later searches column A for these tags.
        TotalSht.Clear()
        Try
            ' April is the model for all twelve blocks. Each block sets DB_Month, adds a tag,
            ' starts a month-specific progress display, then sets StartingYear, EndingYear and
            ' Monthly_ShtName. Monthly_AllTransaction runs only after these shared fields are set,
            ' because it is called without arguments.
            If Mon_Apr = "Yes" Then
                DB_Month = "April"
                TotalSht.Add("Month_Apr")

                StartAprProgress()
                ' The range is built as text in dd-Mon-yyyy form. For year text Y, April runs from
                ' "01-Apr-Y" to "30-Apr-Y". The day of month end is fixed per block: 30 or 31,
                ' with February the only one computed.
                StartingYear = "01-Apr-" & Txt_FinYear.Text & ""
                EndingYear = "30-Apr-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_April"

                Monthly_AllTransaction()
                ' The three calls after Monthly_AllTransaction come before the save, so whatever
                ' they change is part of the saved workbook.
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                ' AutoFilter with no arguments acts on the region around A1 that has just been
                ' selected. On a sheet that already has a filter, it switches that filter off
                ' instead.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                ' Only the exact value "No" skips recording. Any other value, including an empty
                ' string, adds the active sheet's name. The count of recorded names later decides
                ' whether consolidation runs.
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    ' Sorting has its own Try, so a sort failure still lets EndProgressBar close
                    ' this month's progress display.
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                ' Each month ends its own progress display, and the next selected month starts a
                ' new one through its own Start...Progress call.
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            If Mon_May = "Yes" Then
                DB_Month = "May"
                TotalSht.Add("Month_May")


                StartMayProgress()
                StartingYear = "01-May-" & Txt_FinYear.Text & ""
                EndingYear = "31-May-" & Txt_FinYear.Text & ""
                ' The sheet name and the tag do not follow one pattern across months. May uses
                ' "Mon_May" and "Month_May", while July uses "Mon_July" and "Month_Jul". Only the
                ' tag is searched in column A.
                Monthly_ShtName = "Mon_May"
                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If

        Catch ex As Exception

        End Try
        Try
            If Mon_June = "Yes" Then
                DB_Month = "June"

                TotalSht.Add("Month_June")


                StartJunProgress()
                StartingYear = "01-Jun-" & Txt_FinYear.Text & ""
                EndingYear = "30-Jun-" & Txt_FinYear.Text & ""
                ' June keeps the full month name in both the tag ("Month_June") and the sheet name
                ' ("Mon_June").
                Monthly_ShtName = "Mon_June"
                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            If Mon_July = "Yes" Then
                DB_Month = "July"

                TotalSht.Add("Month_Jul")


                StartJulProgress()
                StartingYear = "01-Jul-" & Txt_FinYear.Text & ""
                EndingYear = "31-Jul-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_July"
                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            If Mon_Aug = "Yes" Then
                DB_Month = "August"

                TotalSht.Add("Month_Aug")


                StartAugProgress()
                StartingYear = "01-Aug-" & Txt_FinYear.Text & ""
                EndingYear = "31-Aug-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Aug"
                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            If Mon_Sep = "Yes" Then
                DB_Month = "September"

                TotalSht.Add("Month_Sep")

                StartSepProgress()
                StartingYear = "01-Sep-" & Txt_FinYear.Text & ""
                EndingYear = "30-Sep-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Sep"
                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            If Mon_Oct = "Yes" Then
                DB_Month = "October"

                TotalSht.Add("Month_Oct")


                StartOctProgress()
                StartingYear = "01-Oct-" & Txt_FinYear.Text & ""
                EndingYear = "31-Oct-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Oct"
                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            If Mon_Nov = "Yes" Then
                DB_Month = "November"

                TotalSht.Add("Month_Nov")


                StartNovProgress()
                StartingYear = "01-Nov-" & Txt_FinYear.Text & ""
                EndingYear = "30-Nov-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Nov"

                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            If Mon_Dec = "Yes" Then
                DB_Month = "December"

                TotalSht.Add("Month_Dec")


                StartDecProgress()
                StartingYear = "01-Dec-" & Txt_FinYear.Text & ""
                EndingYear = "31-Dec-" & Txt_FinYear.Text & ""
                Monthly_ShtName = "Mon_Dec"
                Monthly_AllTransaction()

                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            If Mon_Jan = "Yes" Then
                DB_Month = "January"

                TotalSht.Add("Month_Jan")


                StartJanProgress()
                ' From January onward the dates fall in the following calendar year.
                ' Txt_FinYear.Text + 1 relies on VB converting the text to a number and adding, so
                ' year text Y gives "01-Jan-(Y+1)". Non-numeric text throws here, and the block's
                ' Catch then skips the whole month.
                StartingYear = "01-Jan-" & Txt_FinYear.Text + 1 & ""
                EndingYear = "31-Jan-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_Jan"
                Monthly_AllTransaction()

                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try

            If Mon_Feb = "Yes" Then
                DB_Month = "February"

                TotalSht.Add("Month_Feb")


                StartFebProgress()
                StartingYear = "01-Feb-" & Txt_FinYear.Text + 1 & ""
                ' The end of February comes from DateTime.DaysInMonth for the following year. That
                ' gives 29 when the following year is a leap year and 28 otherwise, so the range
                ' is never left at a fixed 28.
                EndingYear = DateTime.DaysInMonth(CInt(Txt_FinYear.Text) + 1, 2) & "-Feb-" & Txt_FinYear.Text + 1 & ""
                Monthly_ShtName = "Mon_Feb"
                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()

            End If
        Catch ex As Exception

        End Try
        Try

            If Mon_Mar = "Yes" Then
                DB_Month = "March"

                TotalSht.Add("Month_Mar")

                StartMarProgress()
                StartingYear = "01-Mar-" & Txt_FinYear.Text + 1 & ""
                EndingYear = "31-Mar-" & Txt_FinYear.Text + 1 & ""
                ' March's sheet name uses the full month ("Mon_March"), while its tag stays
                ' "Month_Mar".
                Monthly_ShtName = "Mon_March"
                Monthly_AllTransaction()
                Del_EmpCol()
                Delete_EmpCol()
                EmpRow()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.Selection.AutoFilter()
                If ShtReadyToAddStatus = "No" Then
                Else
                    DB_MonthWiseShtNames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                End If
                Try
                    SortingBasedOnColumns()
                Catch ex As Exception

                End Try

                EndProgressBar()
            End If
        Catch ex As Exception

        End Try
        Try
            ' After all months are done, EmpRow and column autofit act on whichever sheet is
            ' active then, which is the one left by the last month processed.
            EmpRow()
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
        Catch ex As Exception

        End Try
        Try
            ' Exactly one recorded month sheet jumps straight to Konnect, so nothing is
            ' consolidated. With zero or two or more recorded sheets, control falls through to the
            ' Mon_Consolidate check.
            If DB_MonthWiseShtNames.Count = 1 Then
                GoTo Konnect
            End If
            If Mon_Consolidate = "Yes" Then

                ' The workbook is saved before LoadAppendFiles, so the month sheets built above
                ' are on disk when appending starts.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                STartProgressBar()
                LoadAppendFiles()
                Try
                    ' Each entry in Ary_SelectedCells is used as a range address, selected, and
                    ' given an Accent 1 theme fill lightened by about 60 percent (TintAndShade
                    ' 0.6). A bad address stops the rest of the list, because the Try wraps the
                    ' whole loop.
                    For C As Integer = 0 To Ary_SelectedCells.Count - 1
                        Dim Cell As String = Ary_SelectedCells(C).ToString
                        Globals.ThisAddIn.Application.ActiveSheet.Range("" & Cell & "").Select()
                        With Globals.ThisAddIn.Application.Selection.Interior
                            .Pattern = Excel.Constants.xlSolid
                            .PatternColorIndex = Excel.Constants.xlAutomatic
                            .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                            .TintAndShade = 0.599993896298105
                            .PatternTintAndShade = 0
                        End With
                    Next
                Catch ex As Exception

                End Try
                ' Clears any copy marquee before all cells are selected and autofitted. The
                ' workbook is then saved with the consolidated layout.
                Globals.ThisAddIn.Application.CutCopyMode = False
                Globals.ThisAddIn.Application.Cells.Select()
                Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                EndProgressBar()
            End If
        Catch ex As Exception

        End Try

        Try
            If Mon_Consolidate = "Yes" Then

                ' Removes fill from A2 through the sheet's last used cell, leaving row 1
                ' untouched, before the month tags are coloured below.
                Globals.ThisAddIn.Application.Range("A2", Missing.Value).Select()
                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.ActiveCell.SpecialCells(XlCellType.xlCellTypeLastCell, Missing.Value)).Select()


                With Globals.ThisAddIn.Application.Selection.Interior
                    .Pattern = Excel.Constants.xlNone
                    .TintAndShade = 0
                    .PatternTintAndShade = 0
                End With
                ' For each tag collected in TotalSht, the first cell in column A that contains it
                ' is given a solid fill of the fixed colour value. Months that were not selected
                ' have no tag and are never searched.
                For C As Integer = 0 To TotalSht.Count - 1
                    Dim Str_Text As String = Nothing
                    Str_Text = TotalSht(C).ToString

                    Globals.ThisAddIn.Application.Columns("A:A").Select()
                    With Globals.ThisAddIn.Application.Selection
                        ' Find searches column A for the month tag as part of the cell text,
                        ' ignoring case, starting after the active cell and wrapping. Only the
                        ' first match is coloured. If a tag is not found, that month is skipped
                        ' and the remaining months are still highlighted.
                        Dim Found As Object = .Find(What:="" & Str_Text & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt _
                        :=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, _
                        MatchCase:=False, SearchFormat:=False)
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

                    End With
                    ' Reselects A2 before the next tag, so each search starts just after A2 and
                    ' wraps, instead of starting from the previous match.
                    Globals.ThisAddIn.Application.Range("A2", Missing.Value).Select()

                Next

                Globals.ThisAddIn.Application.Cells(1, 1).Select()
            End If

        Catch ex As Exception

        End Try

        Try
            If Mon_Consolidate = "Yes" Then

                ' The two column cleanup calls run again after consolidation, this time on the
                ' sheet that is active after appending.
                Del_EmpCol()
                Delete_EmpCol()

            End If
        Catch ex As Exception

        End Try

' Reached by falling through after consolidation, or directly when only one month sheet was
' recorded.
Konnect:

        Try
            ' Alerts are switched off again right before the delete, so Excel does not ask to
            ' confirm removing Sheet1. If no sheet has that name, the error is swallowed.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.Sheets("Sheet1").Delete()
        Catch ex As Exception

        End Try

        Try
            ' The index sheet is built only when the checkbox is ticked and the active sheet is
            ' not named Sheet1. The GoTo jumps to the label inside the same If block.
            If Chk_IndexSheet1.Checked = True Then
                Dim Name As String = Nothing
                Name = Globals.ThisAddIn.Application.ActiveSheet.Name
                If Name = "Sheet1" Then
                    GoTo Skip_Process
                End If

                IndexSheet()
Skip_Process:
            End If

            ' The save shares a Try with IndexSheet, so an exception from IndexSheet skips this
            ' save. Without the checkbox, the save still runs.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
        Catch ex As Exception

        End Try

        ' Closes the progress display and the form whatever happened in the stages above, since
        ' every earlier failure was caught.
        EndProgressBar()
        Me.Close()

    End Sub

End Class
