' Drives a payroll-transaction trendline workflow in an Excel add-in, using options chosen on this
' form. Radio buttons turn the filter groups on or off. The trendline checkbox opens a separate
' trendline dialog. DB_TrendLines then reads the DB_Trendline settings, shared through globals, to
' prepare the active sheet and build the chart. It may first merge debit and credit into one
' signed column through Combine_Columns, which saves the workbook. Data then comes from
' PerformGroupBy when group-by fields are chosen, or from an OLE DB read of the sheet, with Excel
' alerts and screen updating off until the end.
Imports Microsoft.Office.Interop.Excel
Imports T_CAAT.ExtensionMethods
Imports WINCER_PF

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Selected options turn off the payroll period, ledger selection and filter groups and both
    ''' extension checkboxes, and Rb_DefaultOptions turns the same controls back on. Each handler
    ''' acts only when its button becomes checked, because CheckedChanged also fires when a button
    ''' is cleared.
    ''' </summary>
    Private Sub Rb_SelectedOptions_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SelectedOptions.CheckedChanged
        If Rb_SelectedOptions.Checked = True Then
            Grp_Payroll_Period.Enabled = False
            Grp_SelectLedgers.Enabled = False
            Grp_Grouped.Enabled = False
            Grp_Equal.Enabled = False
            Grp_Containing.Enabled = False
            Chk_Ext_Parent.Enabled = False
            Chk_Ext_PriGrp.Enabled = False
        End If
    End Sub
    Private Sub Rb_DefaultOptions_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_DefaultOptions.CheckedChanged
        If Rb_DefaultOptions.Checked = True Then

            Grp_Payroll_Period.Enabled = True
            Grp_SelectLedgers.Enabled = True
            Grp_Grouped.Enabled = True
            Grp_Equal.Enabled = True
            Grp_Containing.Enabled = True
            Chk_Ext_Parent.Enabled = True
            Chk_Ext_PriGrp.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets both shared status strings to "True", then shows Frm_Trendline modally, and any error
    ''' from the dialog is swallowed. Clearing the checkbox leaves the status strings unchanged.
    ''' </summary>
    Private Sub Chk_Trendlines_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Trendlines.CheckedChanged
        If Chk_Trendlines.Checked = True Then

            Try
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"
                Try
                    Dim ObjTrendline As New Frm_Trendline()
                    ObjTrendline.ShowDialog()
                Catch ex As Exception

                End Try

            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' DB_Trendline5 is the primary column and DB_Trendline7 the column to transpose. Both must be
    ''' set before anything in the workbook changes.
    ''' </summary>
    Public Sub DB_TrendLines()
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If DB_Trendline7 = "" Then
            MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' Every exit after this point turns both settings back on, either directly or at the end
        ' of this method.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Try
            ' Combine_Columns rethrows on failure, so this Catch restores Excel and stops the run.
            ' When the debit and credit names match, it returns without throwing and the run
            ' continues.
            If DB_Trendline1 = "CombineDebitAndCredit" Then
                Combine_Columns()
            End If
        Catch
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End Try

        ' Runs only for this Office version string. It finds the DB_Trendline7 header in row 1,
        ' builds a column reference from that cell's address with REMOVEALPHA, and replaces blank
        ' cells in that column with 0. If Find returns Nothing, the chained Select throws and the
        ' step is skipped.
        If msoffice = "Excel.Application.14" Then
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7 & "", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim column_add As String = Nothing
                column_add = Globals.ThisAddIn.Application.Selection.Address
                column_add = REMOVEALPHA(column_add)
                Globals.ThisAddIn.Application.ActiveSheet.Columns(column_add & ":" & column_add & "").Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch
            End Try
        End If

        ' The chart placement flags change only for chart output. Worksheet output follows the
        ' new-sheet and below-data choices, DisplayForm clears both, and any other DB_Trendline20
        ' value leaves the flags as they were.
        If DB_Trendline15 = "Chart" Then
            If DB_Trendline20 = "Worksheet" Then
                TrendChartDisplayForm = False
                If DB_Trendline17 = "NewSheet" Then
                    TrendChartNewsheet = True
                Else
                    TrendChartNewsheet = False
                End If
                If DB_Trendline18 = "BelowOfData" Then
                    TrendChartPositionBelow = True
                Else
                    TrendChartPositionBelow = False
                End If
            ElseIf DB_Trendline20 = "DisplayForm" Then
                TrendChartDisplayForm = True
                TrendChartNewsheet = False
                TrendChartPositionBelow = False
            End If
        End If

        Try
            StartPrB()
            ' DB_Trendline9 holds the group-by fields. When it has any, PerformGroupBy produces
            ' both the data and the chart; otherwise the two columns are read straight from the
            ' sheet.
            If DB_Trendline9.Count <> 0 Then

                PerformGroupBy()
                EndPrb()
            Else

                processThread.Show("Adding Trendline...Please wait.")
                Try

                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    tabname = Globals.ThisAddIn.Application.ActiveSheet.Name

                    Dim cn As New OleDbConnection
                    Dim dt As New DataTable
                    ' The ACE provider opens the workbook file named by FullName and treats the
                    ' first row as headers. So the sheet name plus "$" addresses the active sheet,
                    ' and bracketed names must match header text. It reads the file on disk, and
                    ' Combine_Columns saves before this read.
                    cn = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    cn.Open()
                    Try
                        Dim da As OleDbDataAdapter = New OleDbDataAdapter("Select [" & DB_Trendline5 & "],[" & DB_Trendline7 & "] from [" & tabname & "$]", cn)

                        da.Fill(dt)
                    Finally
                        ' Finally closes the connection even when the query fails, for example on
                        ' a column name that is not in the header row.
                        cn.Close()
                    End Try
                    Try
                        ' Only the DisplayForm path uses the table just read, because AddTrendLine
                        ' takes no arguments.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(dt)
                        Else
                            AddTrendLine()
                        End If

                    Catch ex As Exception
                        EndPrb()
                        MessageBox.Show("Unable to add trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Exit Sub
                    End Try

                    If DB_Trendline15 = "Chart" Then
                        AdditionalOptions()
                    Else
                        AdditionalOptions()
                    End If
                Catch ex As Exception

                End Try
                EndPrb()
            End If
            EndPrb()
        Catch ex As Exception

        End Try
        ' Runs even after most failures, because the steps above catch their own exceptions.
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub
    ''' <summary>
    ''' Merges the debit and credit columns into one new signed column after the used range, then
    ''' saves the workbook. DB_Trendline2 and DB_Trendline3 are the header names, and DB_Trendline4
    ''' picks which side becomes negative.
    ''' </summary>
    Private Sub Combine_Columns()
        If DB_Trendline2 = DB_Trendline3 Then
            EndPrb()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
            MessageBox.Show("Both the Selected Debit and Credit column is Same", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If DB_Trendline4 = "Debit" Then
            MinusCol = column - 1
        ElseIf DB_Trendline4 = "Credit" Then
            MinusCol = column
        End If

        If MinusCol = column Then
            OtherCol = column - 1
        Else
            OtherCol = column
        End If

        ' Used-range counts serve as the last row and column index. These match cell positions
        ' only when the data starts at A1.
        row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
        column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count

        Try
            ' The header comes from CheckListOfFieldName with "DR_CR" and goes one column past the
            ' data. totalCol re-reads the width so results land under that header; for example, 8
            ' data columns put the header and amounts in column 9.
            FldName = CheckListOfFieldName("DR_CR")
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = FldName
            totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
            debitCol = DB_Trendline2
            creditCol = DB_Trendline3
            For i = 1 To column
                ' Header matching ignores case and stops at the first match. Only the original
                ' columns are searched, not the new one.
                If LCase(Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value)) = LCase(debitCol) Then
                    d_n = i
                    Exit For
                End If
            Next

            For j = 1 To column
                If LCase(Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.cells(1, j).value)) = LCase(creditCol) Then
                    c_n = j
                    Exit For
                End If
            Next

            For r = 2 To row
                ' Cells are converted to Double, so blanks read as 0. A value that cannot be
                ' converted throws here, outside the inner Try, which ends the loop and skips
                ' the save.
                Dim Debit_cell As Double = Globals.ThisAddIn.Application.Cells(r, d_n).value
                Dim credit_cell As Double = Globals.ThisAddIn.Application.Cells(r, c_n).value
                Try
                    ' In Debit mode, debit 150 with credit 40 gives -110, debit 0 with credit 40
                    ' gives 40, and debit 150 with credit 0 gives -150. Credit mode swaps the
                    ' roles.
                    If DB_Trendline4 = "Debit" Then
                        If (Debit_cell <> 0 And credit_cell <> 0) Then
                            Dim GTAmount As Double = credit_cell - Debit_cell
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = GTAmount
                        ElseIf (Debit_cell = 0) Then
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = credit_cell
                        Else
                            If Debit_cell < 0 Then
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = Debit_cell
                            Else
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = "-" & Debit_cell
                            End If
                        End If
                    ElseIf DB_Trendline4 = "Credit" Then
                        If (credit_cell <> 0 And Debit_cell <> 0) Then
                            Dim GTAmount As Double = Debit_cell - credit_cell
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = GTAmount
                        ElseIf (credit_cell = 0) Then
                            Globals.ThisAddIn.Application.Cells(r, totalCol).value = Debit_cell
                        Else
                            If credit_cell < 0 Then
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = credit_cell
                            Else
                                Globals.ThisAddIn.Application.Cells(r, totalCol).value = "-" & credit_cell
                            End If
                        End If
                    End If
                Catch
                End Try
            Next
            ' Saving here puts the combined column into the file that the later OLE DB read opens.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Me.Close()
        Catch
            ' Rethrows after the message so DB_TrendLines can restore Excel settings and stop.
            MessageBox.Show("Unable to combine the Debit and Credit columns.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Throw
        End Try
        Me.Close()

    End Sub

    ''' <summary>
    ''' Builds trendline data through the grouped-results path. It validates the group fields,
    ''' relies on FrmResultsEarlyBinding to fill cDs, optionally filters by occurrence count,
    ''' exports through FrmNavigate and then draws the trendline. The outer Try swallows any
    ''' exception.
    ''' </summary>
    Protected Sub PerformGroupBy()
        Try
            EmptyGlobalVariables()
            gReActualcond = Nothing
            gReGroupBy = Nothing
            gReGroupByQry = Nothing
            gReFirstFld = "[" & DB_Trendline5 & "]"
            gReSecFld = "[" & DB_Trendline7 & "]"
            ''''''''''''''''''''''''''' Result Fld1'''''''''''''''''''''''''''

            For y As Integer = 0 To DB_Trendline9.Count - 1
                ' The primary column cannot also be a group-by field, and this is checked before
                ' any query runs.
                If DB_Trendline5 = DB_Trendline9(y) Then
                    MessageBox.Show("Cannot Group By Field " & gReFirstFld & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
                    DialogResult = DialogResult.None
                    Exit Sub
                End If
            Next

            ''''''''''''''''''''''''''' Result Fld1'''''''''''''''''''''''''''
            Try
                gRESelFld_ToDis = New ArrayList
                ' DB_Trendline19 supplies the fields to display, copied as strings.
                For i As Integer = 0 To DB_Trendline19.Count - 1
                    gRESelFld_ToDis.Add(DB_Trendline19(i).ToString)
                Next
            Catch ex As Exception

            End Try
            If gReGroupBy <> Nothing Then
                gREQryStr = "Select " & gReFirstFld & "," & gReGroupByQry & " from [" & tabname & "] " & gReActualcond & " group by " & gReGroupBy & "" & gReFirstFld & " "
            End If

            ''''''''''''''''''''''''''''''''''Result fld2''''''''''''''''''''''''''''''''''''''''''''''
            GFName = "TrendLine"

            ''''''''''''''''''''''''' ADDING ECAAT TEMPLATE LOG START '''''''''''''''''''''''''''''
            If eCTemp = "Yes" Then
                ' When eCTemp is "Yes", the step is only recorded in the template log under this
                ' name, and no data is fetched or charted.
                temp_GFunName = "TrendLine"
                AddTo_TemplateLog(1)
                Exit Sub
            End If

            Dim frmNew_1 As New FrmNavigate
            With frmNew_1
                ' FrmResultsEarlyBinding reports success through its return value. On failure
                ' WINCER_Err_Msg carries the message, and an empty first table ends the run with
                ' no chart.
                If FrmResultsEarlyBinding() Then
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndPrb()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                Else
                    MessageBox.Show(WINCER_Err_Msg, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    EndPrb()
                    Exit Sub
                End If

                Dim msummary_copy As DataTable
                ' The summary is copied before cDs is replaced, so the filtering below works on
                ' the copy.
                msummary_copy = cDs.Tables(0).Copy()
                cDs = New DataSet()
                Dim cnt_filter As String = Nothing

                Try
                    ' The count column is named after the first group-by field; for example,
                    ' "[Employee],[Month]" gives "cnt_Employee". If gReGroupBy is Nothing, Split
                    ' throws and cnt_filter stays Nothing.
                    Dim arrGp() As String = gReGroupBy.Split(",")
                    cnt_filter = "cnt_" & arrGp(0).Replace("[", "").Replace("]", "")


                Catch

                End Try


                processThread.Show("Extracting data...Please wait.")

                Dim FilteredValues As DataTable
                Dim FilValue_int As Integer
                FilValue_int = DB_Trendline11
                Try
                    ' In Occurence mode only rows whose count exceeds DB_Trendline11 are kept, so
                    ' a value of 2 keeps counts of 3 or more. CopyToDataTable throws when no row
                    ' matches, and a missing count column also throws, so both cases end with the
                    ' same message.
                    If DB_Trendline10 = "Occurence" Then
                        FilteredValues = msummary_copy.Select("[" & cnt_filter & "]  > " & FilValue_int & "").CopyToDataTable()
                    Else
                        FilteredValues = msummary_copy
                    End If
                Catch

                    MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub

                End Try


                cDs.Tables.Add(FilteredValues)
                ' The audit log receives the filtered row count.
                AddToAuditLog(cDs.Tables(0).Rows.Count)

                .DataGridView1.DoubleBuffered(True)
                ' The grid is bound only so Extract_Result_from_CDs can read from it. cDs is then
                ' replaced by a copy of that result, and the grid is unbound before ExportToExcel.
                .DataGridView1.DataSource = cDs.Tables(0)
                Dim dis_dt As DataSet
                dis_dt = Extract_Result_from_CDs(.DataGridView1)
                cDs = New DataSet
                cDs = dis_dt.Copy
                .DataGridView1.DataSource = Nothing
                .ExportToExcel()
                EndPrb()
                Try
                    ' TL_ExtractValue is read after the export, and "Empty" means there is nothing
                    ' to chart.
                    If TL_ExtractValue = "Empty" Then
                        MessageBox.Show("No records available to generate trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End If
                Catch

                End Try

                processThread.Show("Adding trendline...Please wait.")
                Try
                    ' Same choice as the direct path: DisplayForm draws from the extracted table,
                    ' while AddTrendLine works without it.
                    If DB_Trendline20 = "DisplayForm" Then
                        addTrendlineNewlogic(cDs.Tables(0))
                    Else
                        AddTrendLine()
                    End If
                Catch
                    MessageBox.Show("Unable to add trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                AdditionalOptions()
                EndPrb()
            End With
        Catch
        End Try
    End Sub
End Class
