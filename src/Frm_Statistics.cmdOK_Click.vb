' Handles the OK button of an Excel add-in statistics form. In month-wise mode it builds a start
' and end date for each selected month, runs the monthly report for each month, then builds the
' combined sheet. From that sheet it can make two filtered copies (one keeping zero rows, one
' keeping non-zero rows) and a version of the source itself with an extra header block. Otherwise
' it hands the work to Statistcis. The month loop passes its values through shared members set
' before each report call. The copies must be made before the All step edits or deletes the source
' sheet, and the form closes and Excel's settings are restored at the end whether or not a stage
' failed.
Imports Microsoft.Office.Interop.Excel
Imports System.IO

Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Try
            If Chk_MonthWise.Checked = True Then
                ' Screen updating and alerts are turned off for the whole month-wise run, so sheet
                ' deletions further down happen without confirmation prompts; both are turned back
                ' on at the end of the method.
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                If Chk_Equal.Checked = False And Chk_Greater.Checked = False And Chk_All.Checked = False Then
                    MessageBox.Show("Please select at least one option to perform this function", "T-CAAT",
                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' Exit Sub returns before the Me.Close and restore lines at the end, so the
                    ' form stays open for the user to pick an option, and the two settings have to
                    ' be restored here.
                    Exit Sub
                End If
                Dim iCount As Integer
                Try
                    ' With an empty month list the loop body never runs, but
                    ' StatisticsMonthly_AllExcelSheet is still called afterwards.
                    For iCount = 0 To Ary_SelectedMonthList.Count - 1
                        ' The index, month name and date strings are assigned before each call at
                        ' the end of the loop body, so they hold this month's values when
                        ' Statistcis_MonthlyReports_All runs.
                        MonthlyCount_All = iCount
                        MonthName = Ary_SelectedMonthList(iCount).ToString
                        If MonthName = "AllVch_April" Then
                            ' Dates are dd/MM/yyyy strings. April to December use Mon_Year and
                            ' January to March use MonEndYear, e.g. Mon_Year 2023 and MonEndYear
                            ' 2024 give April 01/04/2023–30/04/2023 and January
                            ' 01/01/2024–31/01/2024. A name matching no branch leaves the previous
                            ' month's dates in place.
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
                            Month_StartDate = "01/01/" & MonEndYear & ""
                            Month_EndDate = "31/01/" & MonEndYear & ""
                        ElseIf MonthName = "AllVch_February" Then
                            Month_StartDate = "01/02/" & MonEndYear & ""
                            Dim FebYear As Integer
                            ' The year is converted through CStr and TryParse, and checked against
                            ' 1 to 9999 because Date.IsLeapYear throws outside that range. For
                            ' example, 2024 gives 29/02/2024, while 2023 or an unparsable year
                            ' falls through to 28.
                            If Integer.TryParse(CStr(MonEndYear), FebYear) AndAlso FebYear >= 1 AndAlso FebYear <= 9999 AndAlso Date.IsLeapYear(FebYear) Then
                                Month_EndDate = "29/02/" & MonEndYear & ""
                            Else
                                Month_EndDate = "28/02/" & MonEndYear & ""
                            End If
                        ElseIf MonthName = "AllVch_March" Then
                            Month_StartDate = "01/03/" & MonEndYear & ""
                            Month_EndDate = "31/03/" & MonEndYear & ""
                        End If

                        Statistcis_MonthlyReports_All()
                    Next
                    Try
                        ' Runs once after every selected month is processed, and any failure here
                        ' is reported and stops the remaining steps.
                        StatisticsMonthly_AllExcelSheet()
                    Catch ex As Exception
                        ' The rethrow reaches the handler below, which shows the message and
                        ' rethrows again to the outermost handler. That handler swallows it, so no
                        ' sheets are built and control goes straight to closing the form.
                        Throw
                    End Try
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Throw
                End Try
                Try
                    'sheets
                    If Chk_Equal.Checked = True Then
                        ' Selecting the source sheet first makes Copy After:=ActiveSheet place the
                        ' copy right after it. The copy then becomes the active sheet, so every
                        ' ActiveSheet call below works on the copy.
                        Globals.ThisAddIn.Application.Sheets(MonthlyAll_FileName & "").Select
                        Globals.ThisAddIn.Application.Sheets(MonthlyAll_FileName & "").Copy(After:=Globals.ThisAddIn _
                    .Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "AllVchStatistics_Equal"
                        Catch ex As Exception
                            ' Renaming fails if a sheet with that name already exists. The
                            ' fallback appends the current second (0–59), e.g.
                            ' "AllVchStatistics_Equal_37". A clash on that name too throws to the
                            ' catch after this block.
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "AllVchStatistics_Equal" & "_" & DateAndTime.Now.Second
                        End Try
                        ' LastRow is used as the bottom of the filter range, and LastCol as the
                        ' filter field number, counted from column A.
                        Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Dim LastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        ' Whole-cell, case-insensitive search of row 1 for the TotalNos header. If
                        ' it is missing, Find returns Nothing and .Select throws, so filtering and
                        ' the save are skipped for this sheet.
                        Globals.ThisAddIn.Application.Selection.Find(What:="TotalNos", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                                                                     LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                                                                     SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        ' The address comes back in absolute form, such as "$F$1".
                        Dim Col As String = Globals.ThisAddIn.Application.Selection.Address

                        ' The REMOVEALPHA result is used as the column part of the filter range
                        ' address built below.
                        Col = REMOVEALPHA(Col)


                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                        ' The selection runs from row 2 down to where End(xlDown) stops from the
                        ' active cell in column A. The header in row 1 is outside it, so the
                        ' delete below cannot remove it.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                        ' The selection is made before the filter is applied, and the delete on
                        ' the next line acts on that selection.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & Col & "$" & LastRow & "").AutoFilter(Field:=LastCol, Criteria1:="<>0", Operator:=XlAutoFilterOperator.xlAnd)
                        ' While the filter is on, deleting the rows removes only the visible ones.
                        ' With "<>0" those are the non-zero rows, so this sheet keeps rows whose
                        ' filtered field is 0. For example, a row holding 0 stays and a row
                        ' holding 5 goes.
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        ' ShowAllData clears the filter so the kept rows are no longer hidden.
                        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                            ' The search finds the first "Groups" cell in column A. If there is
                            ' none, .Select throws and the catch below skips the header block,
                            ' leaving the filtered sheet as it is.
                            Globals.ThisAddIn.Application.Selection.Find(What:="Groups", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                                        LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                                        MatchCase:=False, SearchFormat:=False).Select
                            Dim Addres As String = Globals.ThisAddIn.Application.Selection.Address
                            ' The REMOVENUMERIC result is used as a row number, e.g. "15" gives
                            ' Rows("15:15").
                            Addres = REMOVENUMERIC(Addres)
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(Addres & ":" & Addres & "").Select
                            ' Inserting at the Groups row pushes Groups down one row, and the new
                            ' empty row receives a copy of the row 1 headers.
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                            ' This copies from A1 to the last filled cell in the unbroken run of
                            ' header cells to its right.
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Addres & "").Select
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Addres & "").Select()
                            ' Only the first cell of the pasted header is replaced with the label;
                            ' the other header cells keep their copied text.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Types of Accounts"
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(Addres & ":" & Addres & "").Select
                            ' A second insert at the same row pushes the labelled header down,
                            ' leaving a blank spacer row. Groups at row 15 thus ends as blank 15,
                            ' header 16 and Groups 17.
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        End Try
                        Try
                            ' Column B goes only when one month is selected, as on the Greater and
                            ' combined sheets.
                            If Ary_SelectedMonthList.Count > 1 Then

                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                            End If
                        Catch ex As Exception
                        End Try
                        ' The workbook is saved as soon as this copy is finished, before the
                        ' Greater copy is built.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    End If
                Catch ex As Exception
                    ' Any failure in this block leaves the copy as far as it got, unsaved by this
                    ' block, and the Greater step still runs.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                End Try
                Try
                    If Chk_Greater.Checked = True Then
                        Globals.ThisAddIn.Application.Sheets(MonthlyAll_FileName & "").Select
                        ' The source sheet is still unchanged here, because the All step that
                        ' edits it in place runs later.
                        Globals.ThisAddIn.Application.Sheets(MonthlyAll_FileName & "").Copy(After:=Globals.ThisAddIn _
                    .Application.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "AllVchStatistics_Greater"
                        Catch ex As Exception
                            ' Unlike the Equal fallback, no underscore is placed before the
                            ' seconds, e.g. "AllVchStatistics_Greater37".
                            Globals.ThisAddIn.Application.ActiveSheet.Name = "AllVchStatistics_Greater" & DateAndTime.Now.Second
                        End Try
                        Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Dim LastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="TotalNos", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                                                                     LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows,
                                                                     SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                        Dim Col As String = Globals.ThisAddIn.Application.Selection.Address

                        Col = REMOVEALPHA(Col)
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                        ' Here "=0" shows the zero rows, and deleting the visible rows leaves only
                        ' rows whose filtered field is non-zero: the opposite of the Equal sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$" & Col & "$" & LastRow & "").AutoFilter(Field:=LastCol, Criteria1:="=0", Operator:=XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                            Globals.ThisAddIn.Application.Selection.Find(What:="Groups", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                                        LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                                        MatchCase:=False, SearchFormat:=False).Select
                            Dim Addres As String = Globals.ThisAddIn.Application.Selection.Address
                            Addres = REMOVENUMERIC(Addres)
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(Addres & ":" & Addres & "").Select
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Addres & "").Select
                            Globals.ThisAddIn.Application.ActiveSheet.Paste()
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Addres & "").Select()
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Types of Accounts"
                            Globals.ThisAddIn.Application.ActiveSheet.Rows(Addres & ":" & Addres & "").Select
                            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        End Try
                        Try
                            If Ary_SelectedMonthList.Count > 1 Then

                            Else
                                ' Single-month runs lose column B here, matching the Equal sheet.
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                            End If
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    End If
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                End Try

                Try
                    If Chk_All.Checked = True Then
                        ' This step works on the source sheet itself, not a copy, which is why it
                        ' has to come after both copies are made. There is no row filtering in
                        ' this step.
                        Globals.ThisAddIn.Application.Sheets(MonthlyAll_FileName & "").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select
                        ' If "Groups" is missing, the throw goes to the catch at the end of this
                        ' block, which also skips the column B step.
                        Globals.ThisAddIn.Application.Selection.Find(What:="Groups", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                                  LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext,
                                  MatchCase:=False, SearchFormat:=False).Select
                        Dim Addres As String = Globals.ThisAddIn.Application.Selection.Address
                        Addres = REMOVENUMERIC(Addres)
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(Addres & ":" & Addres & "").Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Addres & "").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Paste()
                        Globals.ThisAddIn.Application.CutCopyMode = False
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & Addres & "").Select()
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Types of Accounts"
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(Addres & ":" & Addres & "").Select
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlDown, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                        Try
                            If Ary_SelectedMonthList.Count > 1 Then

                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                            End If
                        Catch ex As Exception
                        End Try

                    Else
                        ' With All unchecked the source sheet is removed, with alerts off so Excel
                        ' does not ask for confirmation. Any Equal or Greater copies already made
                        ' stay in the workbook.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Sheets(MonthlyAll_FileName & "").Delete
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' The XML file lives under pfFolderPath in PRISAREX\T_CAAT. Any error while
                    ' deleting it is ignored.
                    If File.Exists(pfFolderPath + "\" + "PRISAREX" + "\" + "T_CAAT" + "\" + "test_Db.XML") = True Then
                        File.Delete(pfFolderPath + "\" + "PRISAREX" + "\" + "T_CAAT" + "\" + "test_Db.XML")
                    End If
                Catch ex As Exception

                End Try

            Else
                ' The non-month-wise path hands all the work to Statistcis, skipping the option
                ' check and the month loop.
                Statistcis()
            End If
            Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' This runs for both paths. If there is no sheet called "Sheet1" the delete
                    ' throws and the error is ignored, so IndexSheet is still reached.
                    Globals.ThisAddIn.Application.Sheets("Sheet1").delete
                Catch ex As Exception

                End Try
                If Chk_IndexSheet.Checked = True Then
                    ' IndexSheet is called only when its box is checked, and only after Sheet1 has
                    ' been removed.
                    IndexSheet()
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' The outer handler swallows any error, so the close and restore run after any failure
        ' inside the outer block.
        Me.Close()
        ' Both settings are restored even on the non-month-wise path, where this method never
        ' turned them off.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
