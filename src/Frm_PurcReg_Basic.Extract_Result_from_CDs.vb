' For each row of the given grid, builds a SELECT on the table in tabname, filtered by the row's
' first cell and its group-by values, and runs it. It then computes the count, sum, average,
' maximum and minimum of the field in gReSecFld and records them in the Ary_ lists and through
' Insert_Into_Table_for_TrendLine. AddGroupByClauseForDrillDown must run first for each row,
' because it fills the shared gDGVcurrentValueGroupBy and CntValue that the query and the lists
' then read.
Partial Public Class Frm_PurcReg_Basic
    Inherits Form

#Region "Declaration"


#End Region

#Region "Extract_Result_from_CDs"

    Private Function Extract_Result_from_CDs(DataGridView1 As DataGridView) As DataSet
        Dim resultSet As New DataSet
        Try
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            Dim dtselectedfield As String = Nothing

            Try
                ' With no fields chosen for display, the ordered field list is used when it has as
                ' many entries as the full list; otherwise the full list is used.
                If gRESelFld_ToDis.Count = 0 Then
                    If gCFAllFields.Count = gCFOrderFields.Count Then
                        For i As Integer = 0 To gCFOrderFields.Count - 1
                            dtselectedfield = dtselectedfield & "[" & gCFOrderFields(i) & "],"
                        Next
                    Else
                        For i As Integer = 0 To gCFAllFields.Count - 1
                            dtselectedfield = dtselectedfield & "[" & gCFAllFields(i) & "],"
                        Next
                    End If
                Else
                    For i As Integer = 0 To gRESelFld_ToDis.Count - 1
                        If gCFDate.Contains(gRESelFld_ToDis(i).ToString()) Then
                            dtselectedfield = dtselectedfield & "[" & gRESelFld_ToDis(i).ToString() & "],"
                        Else
                            dtselectedfield = dtselectedfield & "[" & gRESelFld_ToDis(i).ToString() & "],"
                        End If
                    Next
                End If
                ' Each field was appended as "[name],", so this removes only the final comma,
                ' giving for example "[A],[B]".
                dtselectedfield = dtselectedfield.TrimEnd(",")
            Catch ex As Exception
            End Try
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            SamplingDataAdapter = New DataTable ' create our datatable
            For a As Integer = 0 To DataGridView1.Rows.Count - 1
                CelValue = DataGridView1.Rows(a).Cells(0).Value
                Dim CurrentCellvalue1 = DataGridView1.Rows(a).Cells(0).Value
                Dim gReActualcond1 As String = Nothing
                AddGroupByClauseForDrillDown(a, DataGridView1)
                ' Lowercasing the whole clause also lowercases the literal values in it, which
                ' matches the LCASE() wrapping that character columns get in that clause.
                gDGVcurrentValueGroupBy = LCase(gDGVcurrentValueGroupBy)
                ' The clause starts with "Where "; turning its first "where" into " and " lets it
                ' be appended after this query's own WHERE condition.
                gDGVcurrentValueGroupBy = Replace(gDGVcurrentValueGroupBy, "where", " and ", 1, 1)
                Try
                    CelValue = CelValue.trim()
                Catch ex As Exception
                End Try

                Try
                    ' An empty first cell selects the rows where gReFirstFld is null, not the rows
                    ' equal to an empty value.
                    If CelValue = Nothing Then
                        gReActualcond1 = "Select  " & dtselectedfield & " from [" & tabname & "] WHERE " & gReFirstFld & " Is Null " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                    Else
                        If IsDate(CelValue) Then
                            ' Both sides are formatted as dd/mm/yyyy text, so the date is matched
                            ' by day, month and year text rather than as a date value.
                            gReActualcond1 = "Select  " & dtselectedfield & " from [" & tabname & "] WHERE  format(" & gReFirstFld & ",""dd/mm/yyyy"")= Format('" &
                    Convert.ToString(CelValue).Replace("'", "''") & "',""dd/mm/yyyy"")" & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        ElseIf IsNumeric(CelValue) Then
                            ' Numeric values are written unquoted; text values, below, are quoted
                            ' with any single quotes doubled.
                            gReActualcond1 = "Select  " & dtselectedfield & " from [" & tabname & "] WHERE " & gReFirstFld & " = " &
                         CStr(CelValue) & " " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        Else
                            gReActualcond1 = "Select  " & dtselectedfield & " from [" & tabname & "] WHERE " & gReFirstFld &
                                  " = '" + Convert.ToString(CelValue).Replace("'", "''") + "' " + Replace(gReActualcond, "WHERE", " and ") + " " & gDGVcurrentValueGroupBy
                        End If
                    End If

                    Ds1 = FillDataset(gReActualcond1, CommandType.Text, Nothing)

                Catch ex As Exception
                    ' If building or running the query fails, the row is skipped and nothing is
                    ' recorded for it.
                    Continue For
                End Try
                Try
                    ''********************************BEGIN COMPUTING********************************************************** 
                    Dim RecCount As String = Nothing
                    Dim RecSum As String = Nothing
                    Dim RecAvg As String = Nothing
                    Dim RecMax As String = Nothing
                    Dim RecMin As String = Nothing

                    Try
                        ' The aggregate names the column without brackets, while the filter keeps
                        ' them; a failed Compute leaves that figure as Nothing.
                        RecCount = Ds1.Tables(0).Compute("Count(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        RecSum = Ds1.Tables(0).Compute("Sum(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception

                    End Try

                    Try
                        RecAvg = Ds1.Tables(0).Compute("Avg(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception

                    End Try
                    Try
                        RecMax = Ds1.Tables(0).Compute("Max(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception


                    End Try
                    Try
                        RecMin = Ds1.Tables(0).Compute("Min(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Dim Outlier_Percentage As String = Nothing

                    Try
                        ' The spread is measured relative to the minimum: with max 150 and min 100
                        ' this gives (50 × 100) / 100 = 50.
                        Outlier_Percentage = (((CDbl(RecMax) - CDbl(RecMin)) * 100) / CDbl(RecMin))
                    Catch ex As Exception
                    End Try
                    Try
                        ' In "Variance" mode a row is recorded only if its spread exceeds
                        ' DB_Trendline13, or if that threshold is "0".
                        If DB_Trendline12 = "Variance" Then
                            If CDbl(Outlier_Percentage) > CDbl(DB_Trendline13) Or DB_Trendline13 = "0" Then
                                Try
                                    Ary_Cond.Add(CurrentCellvalue1)
                                    ' CntValue holds the value of the last group-by column read
                                    ' for this row by AddGroupByClauseForDrillDown.
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(RecCount)
                                    Ary_Sum.Add(RecSum)
                                    Ary_Avg.Add(RecAvg)
                                    Ary_Min.Add(RecMin)
                                    Ary_Max.Add(RecMax)
                                Catch ex As Exception
                                End Try
                                Insert_Into_Table_for_TrendLine(Ds1)
                                'Function Insert the computed in  Auxilary Table
                            End If
                        Else
                            ' In any other mode every row that queried successfully is recorded.
                            Try
                                Ary_Cond.Add(CurrentCellvalue1)
                                Ary_Cond1.Add(CntValue)
                                Ary_Count.Add(RecCount)
                                Ary_Sum.Add(RecSum)
                                Ary_Avg.Add(RecAvg)
                                Ary_Min.Add(RecMin)
                                Ary_Max.Add(RecMax)
                            Catch ex As Exception
                            End Try
                            Insert_Into_Table_for_TrendLine(Ds1)
                            'Function Insert the computed in  Auxilary Table

                        End If

                    Catch ex As Exception
                    End Try

                    '********************************COMPUTING ENDS********************************************************** 


                Catch ex As Exception
                End Try
            Next
            ' If an exception escapes the row loop, this line is skipped and the returned DataSet
            ' has no tables.
            resultSet.Tables.Add(SamplingDataAdapter)
        Catch ex As Exception

        End Try
        Return resultSet
    End Function


#End Region

#Region "AddGroupByClauseForDrillDown"

    ''' <summary>
    ''' Builds "Where col1=... and col2=..." from the selected grid row's values for each group-by
    ''' column, and stores it in gDGVcurrentValueGroupBy. CntValue is left holding the last column's
    ''' value.
    ''' </summary>
    Private Sub AddGroupByClauseForDrillDown(ByVal selRowNum As Integer, ByVal DataGridView1 As DataGridView)
        Dim dtrowcriteria As String = Nothing
        gDGVcurrentValueGroupBy = Nothing
        Try
            ' The Try covers a gReGroupBy of Nothing; in that case the clause stays Nothing.
            gReGroupBy = gReGroupBy.TrimEnd(",")
        Catch ex As Exception

        End Try

        If gReGroupBy <> Nothing Then
            gDGVcurrentValueGroupBy = "Where "

            Dim grparr As String()
            Dim grparr1 As String

            ' The names without brackets are used to find the grid columns, while the bracketed
            ' names from gReGroupBy are written into the SQL.
            grparr1 = (gReGroupBy.ToString.Replace("[", ""))
            grparr1 = (grparr1.Replace("]", ""))
            grparr = grparr1.Split(",")

            Dim grbarray As String() = (gReGroupBy).Split(",")
            For i As Integer = 0 To grbarray.Count() - 1
                dtrowcriteria = Nothing
                CntValue = DataGridView1.Rows(selRowNum).Cells(Trim(grparr.GetValue(i).ToString)).Value

                ' Character columns are compared through LCASE. Date values are formatted as
                ' mm/dd/yyyy, and numbers are inserted as they are. A null cell becomes IS NULL,
                ' with no trailing comma.
                If IsCharacterField(grbarray.GetValue(i).ToString) Then
                    If IsDBNull(CntValue) Then
                        dtrowcriteria = dtrowcriteria & "LCASE(" & grbarray.GetValue(i).ToString & ") IS NULL"

                    Else
                        dtrowcriteria = dtrowcriteria & "LCASE(" & grbarray.GetValue(i).ToString & ")='" & Convert.ToString(CntValue).Replace("'", "''") & "',"
                    End If
                ElseIf isDateField(grbarray.GetValue(i).ToString) Then
                    If IsDBNull(CntValue) Then
                        dtrowcriteria = dtrowcriteria & grbarray.GetValue(i).ToString & " IS NULL"
                    Else
                        dtrowcriteria = dtrowcriteria & grbarray.GetValue(i).ToString & " = format('" & Convert.ToString(CntValue).Replace("'", "''") & "','mm/dd/yyyy'),"
                    End If
                ElseIf isNumericField(grbarray.GetValue(i).ToString) Then
                    If IsDBNull(CntValue) Then
                        dtrowcriteria = dtrowcriteria & grbarray.GetValue(i).ToString & " IS NULL"
                    Else
                        dtrowcriteria = dtrowcriteria & grbarray.GetValue(i).ToString & "=" & CntValue & ","
                    End If
                End If
                Try
                    dtrowcriteria = dtrowcriteria.TrimEnd(",")
                    ' Each column's condition is followed by " and ", so the clause ends with a
                    ' trailing " and " after the loop.
                    dtrowcriteria = dtrowcriteria & " and "
                    gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy & dtrowcriteria
                Catch ex As Exception
                End Try

            Next
            ' These trims remove that trailing " and ": "Where [A]=1 and " becomes "Where [A]=1
            ' and", then loses "d", "n" and "a", leaving "Where [A]=1 ".
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd(" ")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("d")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("n")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("a")
        End If
    End Sub


#End Region

End Class
