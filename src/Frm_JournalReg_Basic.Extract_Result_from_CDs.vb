' For each row of the given grid, builds a SELECT over table tabname that matches the row's first
' cell and its group-by cells, runs it, and aggregates gReSecFld over the returned rows with
' DataTable.Compute. A row that passes the variance test has its key, group value and five
' measures appended to the Ary_ lists, and its result is passed to
' Insert_Into_Table_for_TrendLine. AddGroupByClauseForDrillDown must run for each row before that
' row's query, because it rewrites the shared gDGVcurrentValueGroupBy and CntValue that the query
' and the lists read. SamplingDataAdapter is reset to a new DataTable on each call and is the
' table the returned DataSet holds.
Imports System.Data.OleDb
Imports System.Data
Imports System.Windows.Forms
Imports System.Management
Imports WINCER_Tab.CustomTabControl
Imports System.Drawing.Drawing2D
Imports WINCER_GRD.GridView
Imports System.Drawing.Printing
Imports WINCER_PF.ChartPrintForm
Imports System.Windows.Forms.DataVisualization.Charting.DataPoint
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the grid value of the last group-by field read by AddGroupByClauseForDrillDown. With
    ''' several group fields only the last one's value remains, and that is what goes into
    ''' Ary_Cond1.
    ''' </summary>
    Private CntValue As Object

    ''' <summary>
    ''' Errors are swallowed at every level. A failure before the final Tables.Add returns an empty
    ''' DataSet.
    ''' </summary>
    Private Function Extract_Result_from_CDs(ByVal DataGridView1 As DataGridView) As DataSet
        Extract_Result_from_CDs = New DataSet

        Try


            Dim gReSelFldcmd As String = Nothing
            Dim k As Integer

            Try
                ' With no display fields chosen, the ordered field list is used when it has as
                ' many entries as the full list, and the full list otherwise. Each name is
                ' bracketed and comma-joined, so A and B give "[A],[B]".
                If gRESelFld_ToDis.Count = 0 Then
                    If gCFAllFields.Count = gCFOrderFields.Count Then
                        For k = 0 To gCFOrderFields.Count - 1
                            gReSelFldcmd = gReSelFldcmd & "[" & gCFOrderFields.Item(k) & "]" & ","
                        Next
                    Else
                        For k = 0 To gCFAllFields.Count - 1
                            gReSelFldcmd = gReSelFldcmd & "[" & gCFAllFields.Item(k) & "]" & ","
                        Next
                    End If
                Else
                    For k = 0 To gRESelFld_ToDis.Count - 1

                        If gCFDate.Contains(gRESelFld_ToDis(k).ToString) Then
                            gReSelFldcmd = gReSelFldcmd & "[" & gRESelFld_ToDis(k).ToString & "],"
                        Else
                            gReSelFldcmd = gReSelFldcmd & "[" & gRESelFld_ToDis(k).ToString & "],"
                        End If
                    Next
                End If

                gReSelFldcmd = gReSelFldcmd.TrimEnd(",")

            Catch ex As Exception

            End Try

            SamplingDataAdapter = New DataTable

            For currow = 0 To DataGridView1.Rows.Count - 1

                CelValue = DataGridView1.Rows(currow).Cells(0).Value

                Dim CelValuwhich_is_original As Object = DataGridView1.Rows(currow).Cells(0).Value
                Dim gDbCondition As String = Nothing
                AddGroupByClauseForDrillDown(currow, DataGridView1)
                ' The group clause begins with "Where ", so the first "where" becomes " and " to
                ' extend the main WHERE. LCase also lowers the quoted values, which matches the
                ' LCASE() applied to character fields.
                gDGVcurrentValueGroupBy = Replace(LCase(gDGVcurrentValueGroupBy), "where", " and ", 1, 1)
                Try
                    CelValue = CelValue.trim
                Catch ex As Exception

                End Try
                Try
                    ' In VB an empty string equals Nothing, so both a blank cell and a DBNull cell
                    ' produce an IS NULL test.
                    If IsDBNull(CelValue) OrElse CelValue = Nothing Then
                        gDbCondition = "Select  " & gReSelFldcmd & " from [" & tabname & "] WHERE " & gReFirstFld &
                            " Is Null " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                    Else

                        ' Both sides are formatted dd/mm/yyyy, so only the calendar day is
                        ' compared. Single quotes in the value are doubled to keep the literal
                        ' intact.
                        If IsDate(CelValue) Then
                            gDbCondition = "Select  " & gReSelFldcmd & " from [" & tabname & "] WHERE  format(" & gReFirstFld &
                                ",""dd/mm/yyyy"")= Format('" & Replace(CStr(CelValue), "'", "''") & "',""dd/mm/yyyy"")" & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        ElseIf IsNumeric(CelValue) Then
                            ' Numeric keys go in unquoted, for example "WHERE [Qty] = 12".
                            gDbCondition = "Select  " & gReSelFldcmd & " from [" & tabname & "] WHERE " & gReFirstFld &
                            " = " & CStr(CelValue) & " " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        Else

                            gDbCondition = "Select  " & gReSelFldcmd & " from [" & tabname & "] WHERE " & gReFirstFld &
                                " = '" + Replace(CStr(CelValue), "'", "''") + "' " + Replace(gReActualcond, "WHERE", " and ") + " " & gDGVcurrentValueGroupBy
                        End If
                    End If

                    Ds1 = FillDataset(gDbCondition, CommandType.Text, Nothing)
                Catch ex As Exception
                    ' If the query fails, the row is skipped and nothing is recorded for it.
                    Continue For
                End Try
                Try
                    Dim GlobalClMeasures1 As String = Nothing
                    Dim GlobalClMeasures2 As String = Nothing
                    Dim GlobalClMeasures3 As String = Nothing
                    Dim GlobalClMeasures4 As String = Nothing
                    Dim GlobalClMeasures5 As String = Nothing
                    Dim r As String = Nothing
                    Try
                        ' Each measure has its own Try, so a measure that fails stays Nothing and
                        ' the others are still computed. The aggregate uses the field name without
                        ' brackets, while the NOT NULL filter keeps them.
                        GlobalClMeasures1 = Ds1.Tables(0).Compute("Count(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception

                    End Try

                    Try
                        GlobalClMeasures2 = Ds1.Tables(0).Compute("Sum(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception

                    End Try

                    Try
                        GlobalClMeasures5 = Ds1.Tables(0).Compute("Avg(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception

                    End Try

                    Try

                        GlobalClMeasures3 = Ds1.Tables(0).Compute("Max(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception

                    End Try

                    Try

                        GlobalClMeasures4 = Ds1.Tables(0).Compute("Min(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception

                    End Try

                    r = Nothing
                    Try
                        ' Percent spread of the maximum over the minimum. With a minimum of 50 and
                        ' a maximum of 80, it gives (30 * 100) / 50 = 60.
                        r = ((CDbl(GlobalClMeasures3) - CDbl(GlobalClMeasures4)) * 100) / CDbl(GlobalClMeasures4)
                    Catch ex As Exception

                    End Try

                    Try
                        ' In Variance mode a row is kept only when its spread exceeds
                        ' DB_Trendline13, unless the threshold is "0", which keeps every row. A
                        ' spread of 60 against a threshold of 50 is kept. All seven lists are
                        ' appended together, so the same index refers to the same row in each.
                        If DB_Trendline12 = "Variance" Then
                            If r > CDbl(DB_Trendline13) Or DB_Trendline13 = "0" Then
                                Try

                                    Ary_Cond.Add(CelValuwhich_is_original)
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(GlobalClMeasures1)
                                    Ary_Sum.Add(GlobalClMeasures2)
                                    Ary_Avg.Add(GlobalClMeasures5)
                                    Ary_Min.Add(GlobalClMeasures4)
                                    Ary_Max.Add(GlobalClMeasures3)
                                Catch ex As Exception

                                End Try
                                Insert_Into_Table_for_TrendLine(Ds1)
                            End If
                        Else

                            Try

                                Ary_Cond.Add(CelValuwhich_is_original)
                                Ary_Cond1.Add(CntValue)
                                Ary_Count.Add(GlobalClMeasures1)
                                Ary_Sum.Add(GlobalClMeasures2)
                                Ary_Avg.Add(GlobalClMeasures5)
                                Ary_Min.Add(GlobalClMeasures4)
                                Ary_Max.Add(GlobalClMeasures3)
                            Catch ex As Exception

                            End Try
                            Insert_Into_Table_for_TrendLine(Ds1)

                        End If
                    Catch ex As Exception

                    End Try
                Catch ex1 As Exception

                End Try
            Next
            Extract_Result_from_CDs.Tables.Add(SamplingDataAdapter)


        Catch es As Exception

        End Try
        Return Extract_Result_from_CDs

    End Function

    ''' <summary>
    ''' Builds "Where cond1 and cond2" for the given grid row, one condition per comma-separated
    ''' field in gReGroupBy. It leaves gDGVcurrentValueGroupBy as Nothing when there is no group
    ''' field.
    ''' </summary>
    Private Sub AddGroupByClauseForDrillDown(ByVal selRowNum As Integer, ByVal DataGridView1 As DataGridView)
        Dim cndn As String = Nothing
        gDGVcurrentValueGroupBy = Nothing
        Try
            gReGroupBy = gReGroupBy.TrimEnd(",")
        Catch ex As Exception

        End Try


        If gReGroupBy <> Nothing Then
            gDGVcurrentValueGroupBy = "Where "
            Dim CelHead As String

            CelHead = gReGroupBy.ToString.Replace("[", "")
            CelHead = CelHead.Replace("]", "")
            Dim A1 As String() = CelHead.Split(",")

            Dim SBSplit As String() = gReGroupBy.Split(",")
            For i = 0 To SBSplit.Count - 1

                cndn = Nothing
                ' The grid cell is looked up by the field name without brackets, so the grid
                ' columns must carry those names.
                CntValue = DataGridView1.Rows(selRowNum).Cells(Trim(A1.GetValue(i).ToString)).Value

                If IsCharacterField(SBSplit.GetValue(i).ToString) = True Then
                    If IsDBNull(CntValue) Then
                        cndn = cndn & "LCASE(" & SBSplit.GetValue(i).ToString & ")" & " IS NULL"
                    Else
                        ' Character fields are compared in lower case on the database side, and
                        ' the value is lowered later by the caller.
                        cndn = cndn & "LCASE(" & SBSplit.GetValue(i).ToString & ")" & "=" & "'" & Replace(CStr(CntValue), "'", "''") & "'" & ","
                    End If

                ElseIf isDateField(SBSplit.GetValue(i).ToString) = True Then

                    If IsDBNull(CntValue) Then
                        cndn = cndn & SBSplit.GetValue(i).ToString & " IS NULL"
                    Else
                        cndn = cndn & SBSplit.GetValue(i).ToString & " = format('" & Replace(CStr(CntValue), "'", "''") & "','mm/dd/yyyy')" & ","
                    End If
                ElseIf isNumericField(SBSplit.GetValue(i).ToString) = True Then
                    If IsDBNull(CntValue) Then
                        cndn = cndn & SBSplit.GetValue(i).ToString & " IS NULL"
                    Else
                        If IsNumeric(CntValue) Then
                            cndn = cndn & SBSplit.GetValue(i).ToString & "=" & CStr(CntValue) & ","
                        Else
                            cndn = cndn & SBSplit.GetValue(i).ToString & "=" & "'" & Replace(CStr(CntValue), "'", "''") & "'" & ","
                        End If
                    End If

                End If
                ' The trailing comma is dropped and " and " is appended, which the trims below
                ' remove from the last condition.
                Try
                    cndn = cndn.TrimEnd(",")
                    cndn = cndn & " and "
                    gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy & cndn
                Catch ex As Exception

                End Try

            Next

            ' Trimming space, d, n and a in that order removes the final " and ". For example,
            ' "Where [Qty]=5 and " becomes "Where [Qty]=5".
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd(" ")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("d")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("n")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("a")

        End If
    End Sub

End Class
