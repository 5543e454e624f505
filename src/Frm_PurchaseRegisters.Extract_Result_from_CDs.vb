' Drills into each row of a summary grid: for every row it queries the underlying table for the
' records behind that row and computes count, sum, average, max and min of the second field over
' them. It then appends these to the shared Ary_* lists and hands the rows to
' Insert_Into_Table_for_TrendLine. AddGroupByClauseForDrillDown runs first for each row and leaves
' its filter in gDGVcurrentValueGroupBy and the row's last group-by value in CntValue, both of
' which Extract_Result_from_CDs then reads. Errors are swallowed at each step, so a failing row is
' skipped or recorded with empty values rather than stopping the loop.
Imports System.Data
Imports System.Data.SqlClient

Imports System.Drawing.Color

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by AddGroupByClauseForDrillDown to the current row's value of the last group-by column,
    ''' then stored in Ary_Cond1 beside that row's aggregates.
    ''' </summary>
    Dim CntValue



    ''' <summary>
    ''' Returns a DataSet holding SamplingDataAdapter; if anything throws before the table is added,
    ''' the DataSet comes back with no tables.
    ''' </summary>
    Private Function Extract_Result_from_CDs(ByVal DataGridView1 As DataGridView) As DataSet
        Dim ReSelFld_ToDisp_Commas As String
        Dim Result_from_CDs_DataSet As DataSet
        Result_from_CDs_DataSet = New DataSet

        Try
            ReSelFld_ToDisp_Commas = Nothing
            Try
                ' With no user-chosen display fields, the ordered field list is used when it
                ' covers every field, otherwise the full field list; each name is bracketed and
                ' comma-joined.
                If gRESelFld_ToDis.Count = 0 Then
                    If gCFAllFields.Count = gCFOrderFields.Count Then
                        For l = 0 To gCFOrderFields.Count - 1
                            ReSelFld_ToDisp_Commas = ReSelFld_ToDisp_Commas + "[" & gCFOrderFields(l) & "],"
                        Next
                    Else
                        For l = 0 To gCFAllFields.Count - 1
                            ReSelFld_ToDisp_Commas = ReSelFld_ToDisp_Commas + "[" & gCFAllFields(l) & "],"
                        Next
                    End If

                Else

                    For gnk = 0 To gRESelFld_ToDis.Count - 1
                        If gCFDate.Contains(gRESelFld_ToDis(gnk).ToString()) Then
                            ReSelFld_ToDisp_Commas = ReSelFld_ToDisp_Commas + "[" + gRESelFld_ToDis(gnk).ToString + "],"
                        Else
                            ReSelFld_ToDisp_Commas = ReSelFld_ToDisp_Commas + "[" + gRESelFld_ToDis(gnk).ToString + "]" + ","
                        End If
                    Next
                End If
                ' Drops the final comma, for example "[A],[B]," becomes "[A],[B]".
                ReSelFld_ToDisp_Commas = ReSelFld_ToDisp_Commas.TrimEnd(",")

            Catch ex1 As Exception
            End Try

            SamplingDataAdapter = New DataTable

            For z = 0 To DataGridView1.Rows.Count - 1
                CelValue = DataGridView1.Rows(z).Cells(0).Value
                ' CelValue is trimmed below for matching, while the untrimmed value is what goes
                ' into Ary_Cond.
                Dim ActualValue = DataGridView1.Rows(z).Cells(0).Value  'Capturing the Origional Value for Array
                Dim sSQL1 As String = Nothing
                'finding the Actual value for the Group By 
                Call AddGroupByClauseForDrillDown(z, DataGridView1)
                ' Lower-casing and turning the first "where" into " and " lets the group-by filter
                ' be appended after this query's own WHERE condition. Character columns are
                ' compared through LCASE, so lower-casing their values keeps them matching.
                gDGVcurrentValueGroupBy = LCase(gDGVcurrentValueGroupBy)
                gDGVcurrentValueGroupBy = Replace(gDGVcurrentValueGroupBy, "where", " and ", 1, 1)



                Try
                    CelValue = CelValue.trim()
                Catch ex1 As Exception
                End Try

                ' The cell's type picks the comparison: NULL test, date compared as dd/mm/yyyy
                ' text, numeric unquoted, otherwise quoted with single quotes doubled.
                Try
                    If CelValue = Nothing Then
                        sSQL1 = "Select  " + ReSelFld_ToDisp_Commas + " from [" + tabname + "] WHERE " + gReFirstFld + " Is Null " + Replace(gReActualcond, "WHERE", " and ") + " " + gDGVcurrentValueGroupBy
                    Else
                        If IsDate(CelValue) = True Then
                            sSQL1 = "Select  " + ReSelFld_ToDisp_Commas + " from [" + tabname + "] WHERE " + " format(" + gReFirstFld + ",""dd/mm/yyyy"")= Format('" & Replace(CelValue & "", "'", "''") & "',""dd/mm/yyyy"")" + Replace(gReActualcond, "WHERE", " and ") + " " & gDGVcurrentValueGroupBy

                        ElseIf IsNumeric(CelValue) = True Then
                            sSQL1 = "Select  " + ReSelFld_ToDisp_Commas + " from [" + tabname + "] WHERE " + gReFirstFld + " = " + CStr(CelValue) + " " + Replace(gReActualcond, "WHERE", " and ") + " " + gDGVcurrentValueGroupBy

                        Else
                            sSQL1 = "Select  " + ReSelFld_ToDisp_Commas + " from [" + tabname + "] WHERE " + gReFirstFld & " = '" + Replace(CelValue & "", "'", "''") + "' " + Replace(gReActualcond, "WHERE", " and ") + " " & gDGVcurrentValueGroupBy
                        End If
                    End If
                    Ds1 = FillDataset(sSQL1, CommandType.Text, Nothing)

                Catch ex2 As Exception
                    ' A row whose query fails is skipped, so no entry is added for it in any Ary_*
                    ' list.
                    Continue For
                End Try


                Try
                    Dim CntValu As String = Nothing
                    Dim SumValu As String = Nothing
                    Dim stdevValue As String = Nothing 'Avg
                    Dim MaxValue As String = Nothing
                    Dim MinValue As String = Nothing

                    Try
                        ' Brackets are stripped because DataTable.Compute expects a bare column
                        ' name inside the aggregate; each aggregate has its own Try, so one
                        ' failure leaves only that value as Nothing.
                        CntValu = Ds1.Tables(0).Compute("Count(" + gReSecFld.Replace("[", "").Replace("]", "") + ")", gReSecFld + " IS NOT NULL")
                    Catch ex1 As Exception
                    End Try

                    Try
                        SumValu = Ds1.Tables(0).Compute("Sum(" + gReSecFld.Replace("[", "").Replace("]", "") + ")", gReSecFld + " IS NOT NULL")
                    Catch ex1 As Exception
                    End Try

                    Try
                        stdevValue = Ds1.Tables(0).Compute("Avg(" + gReSecFld.Replace("[", "").Replace("]", "") + ")", gReSecFld + " IS NOT NULL")
                    Catch ex1 As Exception
                    End Try

                    Try
                        MaxValue = Ds1.Tables(0).Compute("Max(" + gReSecFld.Replace("[", "").Replace("]", "") + ")", gReSecFld + " IS NOT NULL")
                    Catch ex1 As Exception
                    End Try

                    Try
                        MinValue = Ds1.Tables(0).Compute("Min(" + gReSecFld.Replace("[", "").Replace("]", "") + ")", gReSecFld + " IS NOT NULL")
                    Catch ex1 As Exception
                    End Try
                    Dim ressss As String = Nothing
                    Try
                        ' Percentage spread of the maximum over the minimum: with Max 150 and Min
                        ' 100, (50 × 100) / 100 = 50.
                        ressss = ((CDbl(MaxValue) - CDbl(MinValue)) * 100) / (CDbl(MinValue))
                    Catch ex1 As Exception
                    End Try
                    Try
                        ' In Variance mode a row is kept only when its spread exceeds the
                        ' DB_Trendline13 threshold, or when that threshold is "0"; with Max 150,
                        ' Min 100 and threshold 40, 50 > 40 keeps it. Any other mode keeps every
                        ' row.
                        If DB_Trendline12 = "Variance" Then

                            If (CDbl(ressss) > CDbl(DB_Trendline13)) Or DB_Trendline13 = "0" Then
                                Try
                                    ' The seven lists are filled together so that one index refers
                                    ' to the same grid row in each.
                                    Ary_Cond.Add(ActualValue)
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(CntValu)
                                    Ary_Sum.Add(SumValu)
                                    Ary_Avg.Add(stdevValue)
                                    Ary_Min.Add(MinValue)
                                    Ary_Max.Add(MaxValue)
                                Catch ex1 As Exception
                                End Try


                                Call Insert_Into_Table_for_TrendLine(Ds1)
                            End If
                        Else

                            Try
                                Ary_Cond.Add(ActualValue)
                                Ary_Cond1.Add(CntValue)
                                Ary_Count.Add(CntValu)
                                Ary_Sum.Add(SumValu)
                                Ary_Avg.Add(stdevValue)
                                Ary_Min.Add(MinValue)
                                Ary_Max.Add(MaxValue)
                            Catch ex1 As Exception
                            End Try
                            Call Insert_Into_Table_for_TrendLine(Ds1)
                        End If
                    Catch ex2 As Exception
                    End Try

                Catch ex3 As Exception

                End Try
            Next
            Result_from_CDs_DataSet.Tables.Add(SamplingDataAdapter)
        Catch ex As Exception

        End Try
        Return Result_from_CDs_DataSet
    End Function
    ''' <summary>
    ''' Builds "Where col1=v1 and col2=v2" from the group-by columns and the given grid row's
    ''' values, leaving gDGVcurrentValueGroupBy as Nothing when gReGroupBy is empty.
    ''' </summary>
    Private Sub AddGroupByClauseForDrillDown(ByVal selRowNum As Integer, ByVal DataGridView1 As DataGridView)
        Dim gDGVcurrentValueGroupBy1 As String = Nothing
        gDGVcurrentValueGroupBy = Nothing
        Try
            gReGroupBy = gReGroupBy.TrimEnd(",")
        Catch ex As Exception
        End Try

        If gReGroupBy <> Nothing Then
            gDGVcurrentValueGroupBy = "Where "
            Dim values() As String
            ' Bare names locate the grid cells by column name, while the bracketed names from the
            ' split below go into the SQL; both arrays share the same index p.
            Dim groupvar As String = gReGroupBy.ToString.Replace("[", "")
            groupvar = groupvar.Replace("]", "")

            values = groupvar.Split(",")

            Dim Spelit_group_full() As String = gReGroupBy.Split(",")


            For p = 0 To Spelit_group_full.Count - 1

                gDGVcurrentValueGroupBy1 = Nothing
                CntValue = DataGridView1.Rows(selRowNum).Cells(Trim(values.GetValue(p).ToString)).Value

                ' Character fields compare through LCASE, date fields through
                ' format(...,'mm/dd/yyyy') and numeric fields unquoted; a DBNull cell becomes an
                ' IS NULL test.
                If IsCharacterField(Spelit_group_full.GetValue(p).ToString) = True Then

                    If IsDBNull(CntValue) Then
                        gDGVcurrentValueGroupBy1 = gDGVcurrentValueGroupBy1 + "LCASE(" + Spelit_group_full.GetValue(p).ToString() + ") IS NULL"
                    Else
                        gDGVcurrentValueGroupBy1 = gDGVcurrentValueGroupBy1 + "LCASE(" + Spelit_group_full.GetValue(p).ToString() + ")='" & Replace(CntValue & "", "'", "''") & "',"

                    End If
                ElseIf isDateField(Spelit_group_full.GetValue(p).ToString) = True Then
                    If IsDBNull(CntValue) Then
                        gDGVcurrentValueGroupBy1 = gDGVcurrentValueGroupBy1 + Spelit_group_full.GetValue(p).ToString() + " IS NULL"
                    Else
                        gDGVcurrentValueGroupBy1 = gDGVcurrentValueGroupBy1 + Spelit_group_full.GetValue(p).ToString() + " = format('" & Replace(CntValue & "", "'", "''") & "','mm/dd/yyyy'),"
                    End If
                Else
                    If isNumericField(Spelit_group_full.GetValue(p).ToString) = True Then
                        If IsDBNull(CntValue) Then

                            gDGVcurrentValueGroupBy1 = gDGVcurrentValueGroupBy1 + Spelit_group_full.GetValue(p).ToString() + " IS NULL"
                        Else
                            gDGVcurrentValueGroupBy1 = gDGVcurrentValueGroupBy1 + Spelit_group_full.GetValue(p).ToString() + "=" & CntValue & ","

                        End If
                    End If

                End If

                ' For a column of none of the three types the fragment stays Nothing, TrimEnd
                ' throws, and the Catch leaves that column out of the filter.
                Try
                    gDGVcurrentValueGroupBy1 = gDGVcurrentValueGroupBy1.TrimEnd(",")
                    gDGVcurrentValueGroupBy1 = gDGVcurrentValueGroupBy1 + " and "
                    gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy + gDGVcurrentValueGroupBy1
                Catch ex As Exception
                End Try


            Next

            ' Strips the dangling " and": "Where x=1 and " becomes "Where x=1 and", then "Where
            ' x=1 an", "Where x=1 a" and finally "Where x=1 ".
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd(" ")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("d")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("n")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("a")

        End If
    End Sub


End Class
