' Runs the cost-centre report that matches the tab selected on this form, inside the Excel add-in.
' Each run turns off screen updating and alerts, starts a progress bar, calls ListOfCostCategory
' and sets DB_DisplayResults to "Column-Wise" or "Row-Wise" from that tab's radio buttons. The
' "Input" tab then runs up to three report routines. "TabPage1" gathers checked ledgers into
' Ary_CostCentre, runs up to two extractions and collapses each result with a grouped SQL query
' over the sheet. "TabPage2" gathers ledgers into M_Ary_CostCentre, asks for months in a modal
' dialog and builds one report per chosen month, while "TabPage3" fills Ary_SelectedCostCentreList
' and calls CostCentre_Tab. Shared values such as DB_DisplayResults, the selection lists, GFName
' and gREQryStr are filled here before the report routines that follow are called.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Click handler for OK; what it does depends only on the Name of the selected tab page, and a
    ''' tab whose name matches none of the four tested falls straight through to restoring the
    ''' settings and closing the form without running a report.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Screen updating and alerts go off before any sheet work, so the blank-row deletions and
        ' the Sheets.Delete calls further down run without redraws or a confirmation prompt from
        ' Excel.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The progress bar runs from here; EndProgressBar is called before each message box
        ' further down, so the bar is closed before the user is asked anything.
        STartProgressBar()

        Try
            ' Branches compare the tab page's Name property, not its caption; renaming a tab page
            ' in the designer would stop its branch from running.
            If TabControl1.SelectedTab.Name = "Input" Then

                ' ListOfCostCategory runs before the Row-Wise check reads Ary_ListOfCC.Count, and
                ' before any report routine in this branch.
                ListOfCostCategory()

                ' When neither radio button is checked, DB_DisplayResults is not assigned here and
                ' keeps whatever value it already held.
                If Rb_ColumnWise.Checked = True Then
                    DB_DisplayResults = "Column-Wise"
                ElseIf Rb_RowWise.Checked = True Then

                    DB_DisplayResults = "Row-Wise"
                    ' For the row-wise layout, more than four entries in Ary_ListOfCC trigger a
                    ' warning: with 5 entries the user is told only four allocations become extra
                    ' columns, while with exactly 4 there is no prompt and the run continues.
                    If Ary_ListOfCC.Count > 4 Then
                        ' The bar is ended before the dialog, and in this branch it is not started
                        ' again after the user answers Yes.
                        EndProgressBar()
                        Dim result = MessageBox.Show("Only Max. of 4 Cost centre allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
                        ' Yes simply falls through to the reports below; No restores the Excel
                        ' settings and leaves the method.
                        If result = DialogResult.Yes Then
                            'Do Nothing
                        ElseIf result = DialogResult.No Then
                            '* Dont Execute and exit the code
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            ' Returning here skips the Me.Close at the end, so the form stays open
                            ' and the user can change the selection and press OK again.
                            Exit Sub
                        End If

                    End If

                End If

                ' The three checkboxes are independent and run in the order transactions,
                ' vouchers, ledgers; an exception from one is shown in a message box and the
                ' routines after it in this block are skipped, but the method still goes on to
                ' restore settings and close the form.
                Try
                    If Chk_CC_Transactions.Checked = True Then
                        Transaction_CostCentre()
                    End If
                    If Chk_CCVouchers.Checked = True Then
                        Vouchers_CostCentre()
                    End If
                    If Chk_CostCentre_Ledgers.Checked = True Then
                        CostCentre_Ledgers()
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            ElseIf TabControl1.SelectedTab.Name = "TabPage1" Then

                ' "TabPage1" extracts cost-centre data, then regroups each result sheet with a SQL
                ' query over the sheet itself.
                ListOfCostCategory()

                ' Ary_CostCentre is cleared so selections from an earlier click do not pile up;
                ' the three checked lists are then appended in the order group, ledger,
                ' containing, with no check for duplicates, so an item checked in two lists
                ' appears twice.
                Ary_CostCentre.Clear()

                ' CheckedItems holds only ticked entries; with none ticked in a list this loop
                ' does not run and that list adds nothing.
                For AryIndex As Integer = 0 To Chk_Grpledger.CheckedItems.Count - 1
                    Dim ChkGrp_Item As String = Chk_Grpledger.CheckedItems(AryIndex).ToString
                    Ary_CostCentre.Add(ChkGrp_Item)
                Next

                For ItmIndex As Integer = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                    Dim ChkBox_Item As String = Chk_SelectLedger.CheckedItems(ItmIndex).ToString
                    Ary_CostCentre.Add(ChkBox_Item)
                Next

                For AndIndex As Integer = 0 To Chk_Containing.CheckedItems.Count - 1
                    Dim Chk_andIndex As String = Chk_Containing.CheckedItems(AndIndex).ToString
                    Ary_CostCentre.Add(Chk_andIndex)
                Next

                ' The layout choice here reads the Rb_Ext_ radio buttons of this tab, not the Rb_
                ' buttons of the "Input" tab.
                If Rb_Ext_ColWise.Checked = True Then
                    DB_DisplayResults = "Column-Wise"
                ElseIf Rb_Ext_RowWise.Checked = True Then

                    DB_DisplayResults = "Row-Wise"
                    ' Same four-allocation limit as the "Input" tab; answering No returns with the
                    ' form still open.
                    If Ary_ListOfCC.Count > 4 Then
                        EndProgressBar()
                        Dim result = MessageBox.Show("Only Max. of 4 Cost centre allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
                        If result = DialogResult.Yes Then
                            'Do Nothing
                        ElseIf result = DialogResult.No Then
                            '* Dont Execute and exit the code
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub
                        End If

                    End If

                End If

                ' Any exception from either extraction block is caught here without a message, and
                ' the branch still ends the progress bar and restores the settings below.
                Try
                    If Chk_Ext_CCTransactions.Checked = True Then

                        ' Every step after this call works on whichever sheet is active once
                        ' CostCentre_Extraction returns.
                        CostCentre_Extraction()
                        'Deletes the Blank Rows to display the exact data in the results
                        Try
                            ' SpecialCells(xlCellTypeBlanks) picks the empty cells of column B
                            ' within the used range, and EntireRow.Delete removes those rows; when
                            ' column B has no blank cells Excel raises an error, which the empty
                            ' Catch absorbs so the step does nothing.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            ' Settings are set again and the progress bar restarted because the
                            ' Row-Wise prompt above may already have ended the bar.
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            STartProgressBar()
                            Dim Custm_FileName As String
                            ' The source sheet's name is kept for two uses: as the table name in
                            ' the query and as the name given to the result sheet after the source
                            ' is deleted.
                            Custm_FileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            Dim Str_First As String = ""
                            Dim Str_Sec As String = ""

                            Try
                                Dim xn As Object
                                Dim cNext As Object
                                ' For each used column the header in row 1 adds one item to each
                                ' list; with a sheet named Data and a header Amount, Str_First
                                ' gains First([Data$].[Amount]) as [Amount], and Str_Sec gains
                                ' [Data$].[Amount], each with a trailing comma.
                                xn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                                For cNext = 1 To xn Step 1
                                    Dim Str_Add As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cNext).Value()
                                    Str_First += "First([" + Custm_FileName + "$].[" + Str_Add + "]) as [" + Str_Add + "]" + ","
                                    Str_Sec += "[" + Custm_FileName + "$].[" + Str_Add + "]" + ","
                                Next

                                ' TrimEnd drops the last comma, so headers Date and Amount give
                                ' Str_Sec = [Data$].[Date],[Data$].[Amount]; if the header loop
                                ' throws, the lists keep whatever was built so far and the query
                                ' is still run.
                                Str_First = Str_First.TrimEnd(","c)
                                Str_Sec = Str_Sec.TrimEnd(","c)
                            Catch ex As Exception
                            End Try

                            ' GFName and gREQryStr are shared fields set here, before
                            ' FrmResultsEarlyBinding is called; nothing is passed to that call as
                            ' a parameter.
                            GFName = "CC_Extract"
                            ' [Name$] is the form that refers to a worksheet as a table in SQL
                            ' over an Excel file; grouping by every column and taking First of
                            ' each collapses identical rows, so three rows with the same values in
                            ' all columns come back as one.
                            Dim POS_Qry As String = "SELECT " + Str_First + " FROM [" + Custm_FileName + "$] Group By " + Str_Sec + ""
                            gREQryStr = POS_Qry
                            Dim MyReportSheet_key As String = ""
                            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                            ' FrmNavigate is created only to call LoadClassify and ExportToExcel
                            ' on it; this method does not display it.
                            Dim FrmNav As New FrmNavigate

                            With FrmNav
                                ' cDs.Tables(0) is read only after FrmResultsEarlyBinding returns
                                ' True; when it returns False nothing is exported,
                                ' MyReportSheet_key stays empty and the source sheet is left
                                ' untouched.
                                If FrmResultsEarlyBinding() = True Then
                                    ' With zero rows the user sees "No Records Found" and the
                                    ' method returns at once, leaving the form open and skipping
                                    ' the settings restore and the close at the end of this
                                    ' method.
                                    If cDs.Tables(0).Rows.Count = 0 Then
                                        EndProgressBar()
                                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                    Globals.ThisAddIn.Application.DisplayAlerts = False
                                    Globals.ThisAddIn.Application.ScreenUpdating = False
                                    ' LoadClassify is called before ExportToExcel, and the active
                                    ' sheet's name read right after the export is taken as the
                                    ' result sheet.
                                    .LoadClassify()

                                    .ExportToExcel()
                                    MyReportSheet_key = Globals.ThisAddIn.Application.ActiveSheet.Name
                                End If
                            End With
                            'Delete The Sheet Of Original File
                            Try
                                ' An empty key means no result sheet was recorded, and Exit Try
                                ' jumps past the deletion so the source data is kept.
                                If MyReportSheet_key = "" Then Exit Try
                                ' The source sheet is deleted first, then the result sheet is
                                ' renamed to the freed name; renaming in the other order would
                                ' fail because the workbook already holds a sheet with that name,
                                ' and the empty Catch would swallow the error.
                                Globals.ThisAddIn.Application.Sheets(Custm_FileName).Delete()
                                Globals.ThisAddIn.Application.Sheets(MyReportSheet_key).Select()
                                Globals.ThisAddIn.Application.ActiveSheet.Name = Custm_FileName
                                ' The Comma style is applied by position to columns E and F of the
                                ' renamed sheet, so it lands on whichever columns the source
                                ' header order put there.
                                Globals.ThisAddIn.Application.Columns("E:F").Select()
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception
                            End Try

                            'Creating Filter Area :
                            Try
                                ' The filter and frozen header row are applied to the renamed
                                ' result sheet; a failure in either is ignored and the run
                                ' continues.
                                Add_Filter()

                                FreezeHeaderRow()

                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    End If


                    ' Voucher extraction repeats the transaction steps with
                    ' CostCentre_Extraction_Vch as the source; when both boxes are checked the two
                    ' run one after the other, each on the sheet active at its own start.
                    If Chk_Ext_CCVouchers.Checked = True Then

                        ' Steps after this call use the sheet that is active once
                        ' CostCentre_Extraction_Vch returns.
                        CostCentre_Extraction_Vch()
                        'Deletes the Blank Rows to display the exact data in the results
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False
                            Globals.ThisAddIn.Application.ScreenUpdating = False
                            STartProgressBar()
                            Dim Custm_FileName As String
                            Custm_FileName = Globals.ThisAddIn.Application.ActiveSheet.Name
                            Dim Str_First As String = ""
                            Dim Str_Sec As String = ""

                            Try
                                Dim xn As Object
                                Dim cNext As Object
                                xn = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                                For cNext = 1 To xn Step 1
                                    Dim Str_Add As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, cNext).Value()
                                    Str_First += "First([" + Custm_FileName + "$].[" + Str_Add + "]) as [" + Str_Add + "]" + ","
                                    Str_Sec += "[" + Custm_FileName + "$].[" + Str_Add + "]" + ","
                                Next

                                Str_First = Str_First.TrimEnd(","c)
                                Str_Sec = Str_Sec.TrimEnd(","c)
                            Catch ex As Exception
                            End Try

                            ' GFName gets the same "CC_Extract" value as the transaction block.
                            GFName = "CC_Extract"
                            Dim POS_Qry As String = "SELECT " + Str_First + " FROM [" + Custm_FileName + "$] Group By " + Str_Sec + ""
                            gREQryStr = POS_Qry
                            Dim MyReportSheet_key As String = ""
                            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                            Dim FrmNav As New FrmNavigate

                            With FrmNav
                                If FrmResultsEarlyBinding() = True Then
                                    ' As in the transaction block, an empty result returns here
                                    ' before settings are restored and before the form closes.
                                    If cDs.Tables(0).Rows.Count = 0 Then
                                        EndProgressBar()
                                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                    Globals.ThisAddIn.Application.DisplayAlerts = False
                                    Globals.ThisAddIn.Application.ScreenUpdating = False
                                    .LoadClassify()

                                    .ExportToExcel()
                                    MyReportSheet_key = Globals.ThisAddIn.Application.ActiveSheet.Name
                                End If
                            End With
                            'Delete The Sheet Of Original File
                            Try
                                If MyReportSheet_key = "" Then Exit Try
                                ' The same delete-then-rename order is needed here so the result
                                ' sheet can take the source sheet's name.
                                Globals.ThisAddIn.Application.Sheets(Custm_FileName).Delete()
                                Globals.ThisAddIn.Application.Sheets(MyReportSheet_key).Select()
                                Globals.ThisAddIn.Application.ActiveSheet.Name = Custm_FileName
                                Globals.ThisAddIn.Application.Columns("E:F").Select()
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception
                            End Try

                            'Creating Filter Area :
                            Try
                                Add_Filter()

                                FreezeHeaderRow()

                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                    End If


                Catch ex As Exception
                End Try

                ' Reached after both extraction blocks, including after an exception the outer
                ' Catch absorbed.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True

            ElseIf TabControl1.SelectedTab.Name = "TabPage2" Then

                ' "TabPage2" builds monthly reports, one per month the user picks in a separate
                ' dialog.
                ListOfCostCategory()

                ' When none of the three radio buttons is checked the user is asked to pick one,
                ' and the method returns with the form open and without restoring the settings.
                If Not M_Rb_Group.Checked And Not M_Rb_Ledger.Checked And Not M_Rb_Containing.Checked Then
                    EndProgressBar()
                    MessageBox.Show("Please select at least one ledger", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else

                    ' M_Ary_CostCentre is rebuilt from all three checked lists whichever radio
                    ' button is chosen; the radio buttons only decide whether the run may go on at
                    ' all.
                    M_Ary_CostCentre.Clear()

                    For N_Index As Integer = 0 To M_Chk_Grpledger.CheckedItems.Count - 1
                        Dim M_Chk_GrpLedger As String = Me.M_Chk_Grpledger.CheckedItems(N_Index).ToString
                        M_Ary_CostCentre.Add(M_Chk_GrpLedger)
                    Next

                    For ItmIndex As Integer = 0 To M_Chk_SelectLedger.CheckedItems.Count - 1
                        Dim M_Chk_BoxItem As String = M_Chk_SelectLedger.CheckedItems(ItmIndex).ToString
                        M_Ary_CostCentre.Add(M_Chk_BoxItem)
                    Next

                    For OrIndex As Integer = 0 To M_Chk_Containing.CheckedItems.Count - 1
                        Dim M_Chk_OrItem As String = M_Chk_Containing.CheckedItems(OrIndex).ToString
                        M_Ary_CostCentre.Add(M_Chk_OrItem)
                    Next
                End If

                ' The layout choice reads this tab's M_Rb_Ext_ radio buttons.
                If M_Rb_Ext_ColWise.Checked = True Then

                    DB_DisplayResults = "Column-Wise"

                ElseIf M_Rb_Ext_RowWise.Checked = True Then

                    DB_DisplayResults = "Row-Wise"
                    ' Same four-allocation warning; No returns with the form still open.
                    If Ary_ListOfCC.Count > 4 Then
                        EndProgressBar()
                        Dim result = MessageBox.Show("Only Max. of 4 Cost centre allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
                        If result = DialogResult.Yes Then
                            'Do Nothing
                        ElseIf result = DialogResult.No Then
                            '* Dont Execute and exit the code
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub
                        End If

                    End If
                End If

#Region "Monthly_WorkFlow - Monthly Reports"

                Try
                    ' ShowDialog blocks until the month dialog closes, and only then are
                    ' Mon_Cancel and the twelve month flags from Mon_Apr to Mon_Mar read below;
                    ' the dialog is disposed right after it closes.
                    Dim DB_Monthly As New Frm_DB_Monthly
                    DB_Monthly.ShowDialog()
                    DB_Monthly.Dispose()
                Catch ex As Exception
                End Try
                Try
                    ' Mon_Cancel equal to "Yes" closes this form and returns before any month is
                    ' processed.
                    If Mon_Cancel = "Yes" Then
                        Me.Close()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End If
                Catch ex As Exception
                End Try
                '-------------------APR
                Try
                    ' Months run in the order April to March, each in its own Try: a flag of "Yes"
                    ' runs that month's progress bar, report, optional empty-column removal,
                    ' blank-row deletion, filter, frozen header and a workbook save.
                    If Mon_Apr = "Yes" Then
                        StartAprProgress()

                        'Data Setup - Calculating APR
                        CostCentre_Apr()
                        ' The empty Then part means Del_EmpCol runs only when Trendlines is
                        ' unchecked; with it checked, the columns Del_EmpCol would remove are
                        ' kept.
                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If

                        Try
                            ' Rows with a blank column B are deleted from the month's active
                            ' sheet; no blanks makes Excel throw, and the empty Catch turns that
                            ' into a no-op.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try

                        Try
                            Add_Filter()
                            FreezeHeaderRow()

                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        ' Saving after each month keeps the sheets built so far on disk even if a
                        ' later month throws.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    ' An exception anywhere in the month skips the rest of it, including the save,
                    ' closes the bar and moves on to the next month.
                    EndProgressBar()
                End Try
                '--------------------May

                Try
                    ' May repeats the April steps with its own progress bar and CostCentre_May.
                    If Mon_May = "Yes" Then
                        StartMayProgress()
                        CostCentre_May()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try

                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '----------------------------Jun

                Try
                    ' June follows the same sequence; its flag field is Mon_June, not a
                    ' three-letter form.
                    If Mon_June = "Yes" Then
                        StartJunProgress()
                        CostCentre_Jun()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try

                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '-------------------Jul
                Try
                    ' July uses Mon_July and CostCentre_Jul.
                    If Mon_July = "Yes" Then
                        StartJulProgress()
                        CostCentre_Jul()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '------------------Aug
                Try
                    ' August repeats the same steps.
                    If Mon_Aug = "Yes" Then
                        StartAugProgress()
                        CostCentre_Aug()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '-------------------------Sep
                Try
                    ' September repeats the same steps, again saving after its sheet is done.
                    If Mon_Sep = "Yes" Then
                        StartSepProgress()
                        CostCentre_Sep()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '---------------------------Oct
                Try
                    ' October follows the same steps, after September.
                    If Mon_Oct = "Yes" Then
                        StartOctProgress()
                        CostCentre_Oct()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '------------------------------------------------Nov
                Try
                    ' November follows the same steps.
                    If Mon_Nov = "Yes" Then
                        StartNovProgress()
                        CostCentre_Nov()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '-------------------------------------------Dec
                Try
                    ' December follows the same steps.
                    If Mon_Dec = "Yes" Then
                        StartDecProgress()
                        CostCentre_Dec()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '---------------------------------------Jan
                Try
                    ' January to March come after December in this run, so the sheets are built
                    ' from April through March.
                    If Mon_Jan = "Yes" Then
                        StartJanProgress()
                        CostCentre_Jan()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '-------------------------------------------Feb
                Try
                    ' February repeats the same steps.
                    If Mon_Feb = "Yes" Then
                        StartFebProgress()
                        CostCentre_Feb()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
                '-------------------------------------------Mar
                Try
                    ' March is the last month processed; after it the branch falls through to the
                    ' common restore and close.
                    If Mon_Mar = "Yes" Then
                        StartMarProgress()
                        CostCentre_Mar()

                        If M_Chk_Trendlines.Checked = True Then
                        Else
                            Del_EmpCol()
                        End If
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("B").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
                        Catch ex As Exception
                        End Try
                        Try
                            Add_Filter()
                            FreezeHeaderRow()
                            Globals.ThisAddIn.Application.Range("A1").Select()

                        Catch
                        End Try
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                        EndProgressBar()
                    End If
                Catch ex As Exception
                    EndProgressBar()
                End Try
#End Region

            ElseIf TabControl1.SelectedTab.Name = "TabPage3" Then
                ' "TabPage3" reports on chosen cost centres or categories, passing the selection
                ' to CostCentre_Tab.
                ListOfCostCategory()
                If CC_Rb_ColumnWise.Checked = True Then
                    DB_DisplayResults = "Column-Wise"
                ElseIf CC_Rb_RowWise.Checked = True Then

                    DB_DisplayResults = "Row-Wise"
                    If Ary_ListOfCC.Count > 4 Then
                        EndProgressBar()
                        Dim result = MessageBox.Show("Only Max. of 4 Cost centre allocation will be displayed in additional columns. Do you want to proceed? " & vbNewLine & " Click ""Yes"" to proceed." & vbNewLine & " Click ""No"" to exit.", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
                        If result = DialogResult.Yes Then
                            'Do Nothing
                        ElseIf result = DialogResult.No Then
                            '* Dont Execute and exit the code
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Exit Sub
                        End If

                    End If

                End If

                Try
                    ' Only one list is copied, chosen by the first checked radio button;
                    ' CC_Rb_Category and Rb_CC_Parent both read CC_Chk_Grpledger, and with no
                    ' radio button checked the list stays empty but CostCentre_Tab is still
                    ' called.
                    Ary_SelectedCostCentreList.Clear()
                    If CC_Rb_Category.Checked = True Then
                        For Comp_Index As Integer = 0 To Me.CC_Chk_Grpledger.CheckedItems.Count - 1
                            Dim ChkGrp_Item As String = CC_Chk_Grpledger.CheckedItems(Comp_Index).ToString
                            Ary_SelectedCostCentreList.Add(ChkGrp_Item)
                        Next
                    ElseIf CC_Rb_Centre.Checked = True Then
                        For ItmIndex As Integer = 0 To Me.CC_Chk_SelectLedger.CheckedItems.Count - 1
                            Dim ChkBox_Item As String = CC_Chk_SelectLedger.CheckedItems(ItmIndex).ToString
                            Ary_SelectedCostCentreList.Add(ChkBox_Item)
                        Next
                    ElseIf Rb_CC_Parent.Checked = True Then
                        For Comp_Index As Integer = 0 To Me.CC_Chk_Grpledger.CheckedItems.Count - 1
                            Dim ChkGrp_Item As String = CC_Chk_Grpledger.CheckedItems(Comp_Index).ToString
                            Ary_SelectedCostCentreList.Add(ChkGrp_Item)
                        Next
                    ElseIf CC_Rb_Containing.Checked = True Then
                        For AndIndex As Integer = 0 To Me.CC_Chk_Containing.CheckedItems.Count - 1
                            Dim Chk_andIndex As String = CC_Chk_Containing.CheckedItems(AndIndex).ToString
                            Ary_SelectedCostCentreList.Add(Chk_andIndex)
                        Next
                    End If
                Catch ex As Exception
                End Try
                ' CostCentre_Tab sits outside the inner Try, so an exception from it goes to the
                ' outer Catch, which shows the message before the form closes.
                CostCentre_Tab()
            End If
            ' Restoring here covers the normal path; the lines after the outer Try repeat it for
            ' the path through the Catch.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' The error text is shown, then execution continues past End Try to the close and
            ' restore lines.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The form closes and Excel settings are restored even after the outer Catch has
        ' reported an exception. The Exit Sub branches above return before reaching these
        ' lines.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
