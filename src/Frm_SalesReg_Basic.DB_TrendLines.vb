' Builds a trendline from two chosen columns of the active Excel sheet, driven by DB_Trendline
' settings held outside these methods. DB_TrendLines checks that a primary column and a column to
' transpose were chosen. It can first call Combine_Columns to add a net debit/credit column, fills
' blanks in the transposed column on Excel 14, and turns the chart choices into the TrendChart
' flags. With no group-by fields it reads the two columns through an ACE OLE DB query and adds the
' trendline. Otherwise PerformGroupBy runs the grouped query, filters and exports the rows, then
' adds the trendline.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlPivotTableVersionList
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports T_CAAT.ExtensionMethods
Imports WINCER_PF

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the tip-of-the-day form modally and returns when it closes.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim newfrm As New Frm_TCAAT_TipOftheDay
        newfrm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Only checking the box acts: both status strings become "True" and Frm_Trendline opens
    ''' modally. Unchecking leaves the strings as they were, and errors from the dialog are
    ''' swallowed.
    ''' </summary>
    Private Sub Chk_Trendlines_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chk_Trendlines_Vch.CheckedChanged
        If Chk_Trendlines_Vch.Checked = True Then
            Try
                TCAAT_TrendlineStatus = "True"
                DB_TrendLineStatus = "True"
                Try
                    Dim newfrm As New Frm_Trendline
                    newfrm.ShowDialog()
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Entry point for the trendline run. Excel alerts and screen updating are off while it works
    ''' and are switched back on at both validation exits and at the end.
    ''' </summary>
    Sub DB_TrendLines()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        If DB_Trendline5 = "" Then
            MessageBox.Show("Please select Primary Column.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If
        If DB_Trendline7 = "" Then
            MessageBox.Show("Please select Column to Transpose.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        ' Combine_Columns runs only in "CombineDebitAndCredit" mode. Any exception from it is
        ' ignored and the run carries on.
        Try
            If DB_Trendline1 = "CombineDebitAndCredit" Then
                Combine_Columns()
            End If
        Catch ex As Exception

        End Try
        ' The blank-to-zero step runs only when msoffice holds the Excel 14 version string.
        If msoffice = "Excel.Application.14" Then
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                ' Finds the row 1 header equal to DB_Trendline7 as a whole cell, ignoring case. If
                ' there is no match, Find returns Nothing and Select throws, so the Catch skips
                ' the fill.
                Globals.ThisAddIn.Application.Selection.Find(What:=DB_Trendline7, After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim addr As String = Nothing
                addr = Globals.ThisAddIn.Application.Selection.Address
                addr = REMOVEALPHA(addr)
                ' The REMOVEALPHA result is used as both ends of a Columns range, which selects
                ' one whole column.
                Globals.ThisAddIn.Application.ActiveSheet.Columns(addr & ":" & addr & "").Select()
                ' An empty search value with whole-cell matching makes Excel write 0 into the
                ' column's empty cells.
                Globals.ThisAddIn.Application.Selection.Replace(What:="", Replacement:="0", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Catch ex As Exception

            End Try
        End If

        ' The TrendChart flags change only in "Chart" mode. Worksheet output picks new sheet or
        ' not, and below data or not. DisplayForm clears both flags. Any other DB_Trendline20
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
            ' DB_Trendline9 holds the group-by fields. A non-empty list sends the whole run
            ' through PerformGroupBy.
            If DB_Trendline9.Count <> 0 Then
                PerformGroupBy()
                EndPrb()
            Else
                processThread.Show("Adding Trendline...Please wait.")
                Try
                    ' The provider opens the file at FullName, so the query reads the workbook as
                    ' last saved. Combine_Columns saves for this reason.
                    s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    tabname = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Dim con As New OleDbConnection
                    Dim dt As New System.Data.DataTable
                    ' HDR=YES makes row 1 the field names. The two chosen columns are joined into
                    ' the select in brackets, and the sheet is addressed as [name$].
                    con = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
                    con.Open()
                    ' The resulting table has just the two chosen columns, with the primary column
                    ' first.
                    Dim myquery As String = "Select [" + DB_Trendline5 + "],[" + DB_Trendline7 + "] from [" + tabname + "$]"
                    Dim da As New OleDbDataAdapter(myquery, con)
                    Try
                        da.Fill(dt)
                    Finally
                        con.Close()
                    End Try
                    Try
                        ' DisplayForm hands the table to addTrendlineNewlogic. Worksheet output
                        ' calls AddTrendLine, which runs after the TrendChart flags above are set.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(dt)
                        Else
                            AddTrendLine()
                        End If
                    Catch ex As Exception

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

        ' The form closes before Excel's alerts and screen updating come back on.
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Writes a net column after the last used column, headed by CheckListOfFieldName("DR_CR"). In
    ''' Debit mode, debit 500 and credit 200 give -300, debit 0 and credit 200 give 200, and debit
    ''' 500 with credit 0 gives -500. Credit mode mirrors this with the roles swapped.
    ''' </summary>
    Private Sub Combine_Columns()
        ' The same column cannot be both debit and credit. This exit returns to DB_TrendLines,
        ' which goes on with the rest of the run.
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
        ' Row and column counts come from the used range, so header row 1 and data from row 2 are
        ' expected.
        row = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
        column = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count

        Try
            FldName = CheckListOfFieldName("DR_CR")
            ' The header goes one column past the used range. totalCol is read again after the
            ' write, so it points at that new column.
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, column + 1).value = FldName

            totalCol = Globals.ThisAddIn.Application.ActiveSheet.usedrange.columns.count
            debitCol = DB_Trendline2
            creditCol = DB_Trendline3

            For i = 1 To column
                ' Header lookup ignores case. If no header matches, d_n keeps whatever value it
                ' held before.
                If LCase(Convert.ToString((Globals.ThisAddIn.Application.ActiveSheet.cells(1, i)).value)) = LCase(debitCol) Then
                    d_n = i
                    Exit For
                End If
            Next

            For i = 1 To column
                If LCase(Convert.ToString((Globals.ThisAddIn.Application.ActiveSheet.cells(1, i)).value)) = LCase(creditCol) Then
                    c_n = i
                    Exit For
                End If
            Next

            For j = 2 To row
                ' Cell values are converted to Double, so a blank reads as 0 and decimals are
                ' kept. A text or out-of-range value throws inside the per-row Try.
                ' A failed read or write skips only this row and the loop continues.
                Try
                    ' Application.Cells refers to the active sheet, the same sheet whose headers
                    ' were searched.
                    Dim val As Double = Globals.ThisAddIn.Application.Cells(j, d_n).value
                    Dim val_Cr As Double = Globals.ThisAddIn.Application.Cells(j, c_n).value

                    If DB_Trendline4 = "Debit" Then
                        ' Debit mode with both values non-zero gives credit minus debit. Debit 100
                        ' and credit 40 gives -60.
                        If val <> 0 And val_Cr <> 0 Then
                            Dim op As Double
                            op = val_Cr - val
                            Globals.ThisAddIn.Application.Cells(j, totalCol).value = op

                        ElseIf val = 0 Then
                            Dim opCredit As Double
                            opCredit = val_Cr
                            Globals.ThisAddIn.Application.Cells(j, totalCol).value = opCredit
                        Else
                            ' A negative debit is written unchanged, so -50 stays -50. A positive
                            ' one is written as the text "-" joined to the number.
                            If val < 0 Then
                                Globals.ThisAddIn.Application.Cells(j, totalCol).value = val
                            Else
                                Globals.ThisAddIn.Application.Cells(j, totalCol).value = "-" & val
                            End If
                        End If

                    ElseIf DB_Trendline4 = "Credit" Then
                        ' Credit mode mirrors the debit branch: debit minus credit when both are
                        ' non-zero, the debit alone when the credit is zero.
                        If val_Cr <> 0 And val <> 0 Then
                            Dim opCredit As Double
                            opCredit = val - val_Cr
                            Globals.ThisAddIn.Application.Cells(j, totalCol).value = opCredit

                        ElseIf val_Cr = 0 Then
                            Dim op As Double
                            op = val
                            Globals.ThisAddIn.Application.Cells(j, totalCol).value = op
                        Else
                            If val_Cr < 0 Then
                                Globals.ThisAddIn.Application.Cells(j, totalCol).value = val_Cr
                            Else
                                Globals.ThisAddIn.Application.Cells(j, totalCol).value = "-" & val_Cr
                            End If
                        End If

                    End If
                Catch ex As Exception

                End Try

            Next

            ' Saving puts the new column on disk, where the OLE DB query in DB_TrendLines can read
            ' it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Me.Close()
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub

    Protected Sub PerformGroupBy()
        Try
            ' Clears the shared query globals so values from an earlier run cannot leak into this
            ' query.
            EmptyGlobalVariables()
            gReActualcond = Nothing
            gReGroupBy = Nothing
            gReGroupByQry = Nothing
            ' Field names are bracketed so names with spaces still work in the SQL.
            gReFirstFld = "[" & DB_Trendline5 & "]"
            gReSecFld = "[" & DB_Trendline7 & "]"

            ' The primary column cannot also be a group-by field. This exit shows a message and
            ' resets DialogResult to None.
            For i = 0 To DB_Trendline9.Count - 1
                If DB_Trendline5 = DB_Trendline9(i) Then
                    MessageBox.Show("Cannot Group By Field " & gReFirstFld & "", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.Cursor = XlMousePointer.xlDefault
                    DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            Next
            Try
                gRESelFld_ToDis = New ArrayList
                ' The display fields from DB_Trendline19 are copied as strings into a new list
                ' each run.
                For i = 0 To DB_Trendline19.Count - 1
                    gRESelFld_ToDis.Add(DB_Trendline19(i).ToString)
                Next
            Catch ex As Exception

            End Try

            If gReGroupBy <> Nothing Then
                gREQryStr = "Select " + gReFirstFld + "," + gReGroupByQry + " from [" + tabname + "] " + gReActualcond + " group by " + gReGroupBy + "" & gReFirstFld & " "
            End If
            GFName = "TrendLine"
            ' In template mode the step is only logged under "TrendLine" and no query runs.
            If eCTemp = "Yes" Then
                temp_GFunName = "TrendLine"
                AddTo_TemplateLog(1)
            Else
                Dim newfrm As New FrmNavigate
                With newfrm
                    ' FrmResultsEarlyBinding fills cDs when it succeeds. A result with no rows, or
                    ' a failure, ends the step after a message.
                    If FrmResultsEarlyBinding() = True Then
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
                    ' The first table is copied out and cDs is replaced, so the filtered table can
                    ' become cDs's only table.
                    Dim dt As System.Data.DataTable = cDs.Tables(0).Copy
                    cDs = New DataSet

                    Dim cntAlias As String = Nothing
                    Try
                        ' The count column's name is "cnt_" plus the first group-by field without
                        ' brackets, so "[Region],[Month]" gives "cnt_Region". If this fails, the
                        ' alias stays Nothing.
                        Dim sgby3() As String = gReGroupBy.Split(",")
                        cntAlias = ("cnt_" & sgby3(0).Replace("[", "").Replace("]", ""))
                    Catch ex As Exception

                    End Try

                    processThread.Show("Extracting data...Please wait.")

                    Dim c_value As Integer
                    c_value = DB_Trendline11

                    Dim tr As DataSet
                    Dim dtOcc As System.Data.DataTable
                    Try
                        ' Occurence mode keeps rows whose count is strictly above DB_Trendline11.
                        ' A value of 3 keeps counts of 4 and up. CopyToDataTable throws when
                        ' nothing matches, and that lands in the Catch with its message.
                        If DB_Trendline10 = "Occurence" Then
                            dtOcc = dt.Select("[" + cntAlias + "]  > " & c_value & "").CopyToDataTable
                        Else
                            dtOcc = dt
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Please select a valid condition for trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Exit Sub
                    End Try

                    cDs.Tables.Add(dtOcc)


                    ' The audit log records the row count after the occurrence filter.
                    AddToAuditLog(cDs.Tables(0).Rows.Count)

                    .DataGridView1.DoubleBuffered(True)
                    .DataGridView1.DataSource = cDs.Tables(0)
                    ' Extract_Result_from_CDs reads the grid-bound table, and its copy becomes
                    ' cDs. The grid is unbound before ExportToExcel runs.
                    tr = Extract_Result_from_CDs(.DataGridView1)
                    cDs = New DataSet
                    cDs = tr.Copy
                    .DataGridView1.DataSource = Nothing
                    .ExportToExcel()
                    EndPrb()

                    Try
                        ' TL_ExtractValue is "Empty" when the extract produced nothing to chart.
                        ' The step stops there and switches screen updating and alerts back on.
                        If TL_ExtractValue = "Empty" Then
                            MessageBox.Show("No records available to generate trendline.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Globals.ThisAddIn.Application.ScreenUpdating = True
                            Globals.ThisAddIn.Application.DisplayAlerts = True
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try

                    processThread.Show("Adding trendline...Please wait.")
                    Try
                        ' Same branch as the ungrouped path, but fed with the filtered and
                        ' extracted table. Exceptions are swallowed, so AdditionalOptions still
                        ' runs.
                        If DB_Trendline20 = "DisplayForm" Then
                            addTrendlineNewlogic(cDs.Tables(0))
                        Else
                            AddTrendLine()
                        End If
                    Catch ex As Exception

                    End Try

                    AdditionalOptions()
                    EndPrb()
                End With
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
