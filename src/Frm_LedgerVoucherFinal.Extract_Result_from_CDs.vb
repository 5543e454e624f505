' Turns each row of a grid into a filtered query and aggregates the second report field for it.
' Extract_Result_from_CDs builds the selected column list once. For each row it calls
' AddGroupByClauseForDrillDown to turn that row's group-by cells into extra conditions, then runs
' the query and computes count, sum, average, min and max. Rows that pass the optional variance
' test go into parallel lists and into the trend-line table. AddGroupByClauseForDrillDown hands
' back its clause through the shared fields gDGVcurrentValueGroupBy and CntValue, so it must run
' before either is read.
Imports System.Globalization

Partial Public Class Frm_LedgerVoucherFinal
    Inherits Form

    ''' <summary>
    ''' Holds the value of the last group-by cell read by AddGroupByClauseForDrillDown. The caller
    ''' then stores it in Ary_Cond1 for the same row.
    ''' </summary>
    Dim CntValue


    ''' <summary>
    ''' Returns a DataSet holding the SamplingDataAdapter table. An exception outside the per-row
    ''' handlers returns the DataSet without that table.
    ''' </summary>
    Private Function Extract_Result_from_CDs(DataGridView1 As DataGridView) As DataSet
        Dim dsResult As New DataSet
        Try


            Dim Qry_GroupBy As String

            ' Column list priority: gRESelFld_ToDis when it has entries, otherwise gCFOrderFields
            ' when it matches gCFAllFields in count, otherwise gCFAllFields. Each name is
            ' bracketed and the trailing comma is trimmed.
            Qry_GroupBy = Nothing
            Try
                If gRESelFld_ToDis.Count = 0 Then
                    If gCFAllFields.Count = gCFOrderFields.Count Then
                        For i As Integer = 0 To gCFOrderFields.Count - 1
                            Qry_GroupBy = Qry_GroupBy & "[" & gCFOrderFields(i) & "],"
                        Next
                    Else
                        For i As Integer = 0 To gCFAllFields.Count - 1
                            Qry_GroupBy = Qry_GroupBy & "[" & gCFAllFields(i) & "],"
                        Next
                    End If
                Else
                    For i As Integer = 0 To gRESelFld_ToDis.Count - 1
                        If gCFDate.Contains(gRESelFld_ToDis(i).ToString()) Then
                            Qry_GroupBy = Qry_GroupBy & "[" & gRESelFld_ToDis(i).ToString() & "],"
                        Else
                            Qry_GroupBy = Qry_GroupBy & "[" & gRESelFld_ToDis(i).ToString() & "],"
                        End If
                    Next
                End If
                Qry_GroupBy = Qry_GroupBy.TrimEnd(",")
            Catch ex As Exception

            End Try
            ' The table is recreated empty on every call and attached to the result only after all
            ' rows are processed.
            SamplingDataAdapter = New DataTable
            For k As Integer = 0 To DataGridView1.Rows.Count - 1
                CelValue = DataGridView1.Rows(k).Cells(0).Value
                Dim newAccount_NO = DataGridView1.Rows(k).Cells(0).Value
                Dim SamplingData As String
                SamplingData = Nothing
                AddGroupByClauseForDrillDown(k, DataGridView1)
                ' The drill-down clause begins with "Where". Lowercasing it and swapping the first
                ' "where" for " and " lets it be appended after the WHERE already built here. The
                ' whole clause, including its literals, is lowercased, which fits the LCASE(field)
                ' comparisons it contains.
                gDGVcurrentValueGroupBy = Replace(LCase(gDGVcurrentValueGroupBy), "where", " and ", 1, 1)

                Try
                    ' Wrapped in Try because the cell may hold DBNull or a non-string, where the
                    ' late-bound Trim fails and the value is kept unchanged.
                    CelValue = CelValue.trim()
                Catch ex As Exception

                End Try
                Try
                    ' Picks the comparison from the cell value. An empty value gives IS NULL.
                    ' Dates are compared as dd/mm/yyyy text. Numbers use NumericLiteral. Anything
                    ' else becomes a quoted literal with embedded quotes doubled.
                    If CelValue = Nothing Then
                        SamplingData = "Select " & " " & Qry_GroupBy & " from [" & tabname & "] WHERE " & gReFirstFld & " Is Null" & " " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                    Else
                        If IsDate(CelValue) Then
                            SamplingData = "Select " & " " & Qry_GroupBy & " from [" & tabname & "] WHERE " & " " & "format(" & gReFirstFld & ",""dd/mm/yyyy"")= Format('" & Replace(CStr(CelValue), "'", "''") & "',""dd/mm/yyyy""" & ")" & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        ElseIf IsNumeric(CelValue) Then
                            SamplingData = "Select " & " " & Qry_GroupBy & " from [" & tabname & "] WHERE " & gReFirstFld & " = " & NumericLiteral(CelValue) & " " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        Else
                            SamplingData = "Select " & " " & Qry_GroupBy & " from [" & tabname & "] WHERE " & gReFirstFld & " = '" + Replace(CStr(CelValue), "'", "''") + "' " + Replace(gReActualcond, "WHERE", " and ") + " " & gDGVcurrentValueGroupBy
                        End If
                    End If
                    Ds1 = FillDataset(SamplingData, CommandType.Text, Nothing)
                Catch ex As Exception
                    ' A row whose query cannot be built or run is skipped entirely and adds
                    ' nothing to the lists.
                    Continue For
                End Try
                Try

                    Dim TotalCnt As String = Nothing
                    Dim TotalSum As String = Nothing
                    Dim Totalmin As String = Nothing
                    Dim Totalmax As String = Nothing
                    Dim TotalAvg As String = Nothing
                    Try
                        ' The aggregate expression takes the bare column name, while the IS NOT
                        ' NULL filter keeps the brackets. Each aggregate has its own Try, so one
                        ' failure leaves only that value as Nothing.
                        TotalCnt = Ds1.Tables(0).Compute("Count(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        TotalSum = Ds1.Tables(0).Compute("Sum(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        TotalAvg = Ds1.Tables(0).Compute("Avg(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        Totalmax = Ds1.Tables(0).Compute("Max(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        Totalmin = Ds1.Tables(0).Compute("Min(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Dim RateinPer As String = Nothing
                    Try
                        ' Spread of the range relative to the minimum. For example, max 150 and
                        ' min 100 give (50 * 100) / 100 = 50.
                        RateinPer = ((CDbl(Totalmax) - CDbl(Totalmin)) * 100) / CDbl(Totalmin)
                    Catch ex As Exception

                    End Try
                    Try
                        ' In Variance mode a row is kept only when its spread exceeds
                        ' DB_Trendline13, or when that threshold is "0". In any other mode every
                        ' row that got this far is kept.
                        If DB_Trendline12 = "Variance" Then
                            If CDbl(RateinPer) > CDbl(DB_Trendline13) Or DB_Trendline13 = "0" Then
                                Try
                                    ' The seven lists are appended together so that one index
                                    ' refers to the same grid row in each list.
                                    Ary_Cond.Add(newAccount_NO)
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(TotalCnt)
                                    Ary_Sum.Add(TotalSum)
                                    Ary_Avg.Add(TotalAvg)
                                    Ary_Min.Add(Totalmin)
                                    Ary_Max.Add(Totalmax)
                                Catch ex As Exception

                                End Try
                                Insert_Into_Table_for_TrendLine(Ds1)
                            End If
                        Else
                            Try
                                Ary_Cond.Add(newAccount_NO)
                                Ary_Cond1.Add(CntValue)
                                Ary_Count.Add(TotalCnt)
                                Ary_Sum.Add(TotalSum)
                                Ary_Avg.Add(TotalAvg)
                                Ary_Min.Add(Totalmin)
                                Ary_Max.Add(Totalmax)
                            Catch ex As Exception

                            End Try
                            Insert_Into_Table_for_TrendLine(Ds1)
                        End If
                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try
            Next

            ' The table is added even when no row was kept.
            dsResult.Tables.Add(SamplingDataAdapter)
        Catch ex As Exception

        End Try
        Extract_Result_from_CDs = dsResult
    End Function

    ''' <summary>
    ''' Builds gDGVcurrentValueGroupBy as "Where cond and cond ..." from the gReGroupBy fields,
    ''' using the values in row selRowNum. When gReGroupBy is empty it leaves the field Nothing.
    ''' </summary>
    Private Sub AddGroupByClauseForDrillDown(selRowNum As Integer, DataGridView1 As DataGridView)
        Dim Qry_GroupBy As String = Nothing

        Qry_GroupBy = Nothing

        gDGVcurrentValueGroupBy = Nothing

        Try
            gReGroupBy = gReGroupBy.TrimEnd(",")
        Catch ex As Exception

        End Try

        If gReGroupBy <> Nothing Then
            gDGVcurrentValueGroupBy = "Where "
            Dim str2() As String 'Declaring an Array
            Dim str As String
            ' str2 holds the names without brackets, which are used to look up grid columns.
            ' lineArray keeps the bracketed names for the SQL text. Both split on the same commas,
            ' so index i refers to the same field in each.
            str = gReGroupBy.ToString.Replace("[", "")
            str = str.Replace("]", "")
            str2 = str.Split(",")
            Dim lineArray As String() = gReGroupBy.Split(",")
            Dim iLen As Integer = lineArray.Count
            For i = 0 To iLen - 1 'Execution of Loop continues depending upon the Array Size
                Qry_GroupBy = Nothing
                CntValue = DataGridView1.Rows(selRowNum).Cells(Trim(str2.GetValue(i).ToString)).Value
                ' Character fields compare LCASE(field) with the value. Date fields compare with
                ' format(value,'mm/dd/yyyy'). Numeric fields use NumericLiteral. DBNull always
                ' becomes IS NULL. A field of none of these types adds only the " and " separator.
                If IsCharacterField(lineArray.GetValue(i).ToString()) Then
                    If IsDBNull(CntValue) Then
                        Qry_GroupBy = Qry_GroupBy & "LCASE(" & lineArray.GetValue(i).ToString() & ")" & " " & "IS NULL"
                    Else
                        Qry_GroupBy = Qry_GroupBy & "LCASE(" & lineArray.GetValue(i).ToString() & ")" & "='" & Replace(CStr(CntValue), "'", "''") & "',"

                    End If
                ElseIf isDateField(lineArray.GetValue(i).ToString()) Then
                    If IsDBNull(CntValue) Then
                        Qry_GroupBy = Qry_GroupBy & lineArray.GetValue(i).ToString() & " " & "IS NULL"
                    Else
                        Qry_GroupBy = Qry_GroupBy & lineArray.GetValue(i).ToString() & " " & "=" & " " & "format('" & Replace(CStr(CntValue), "'", "''") & "','mm/dd/yyyy')" & ","
                    End If
                ElseIf isNumericField(lineArray.GetValue(i).ToString()) Then
                    If IsDBNull(CntValue) Then
                        Qry_GroupBy = Qry_GroupBy & lineArray.GetValue(i).ToString() & " " & "IS NULL"
                    Else
                        Qry_GroupBy = Qry_GroupBy & lineArray.GetValue(i).ToString() & "=" & NumericLiteral(CntValue) & ","
                    End If
                End If
                Try
                    Qry_GroupBy = Qry_GroupBy.TrimEnd(",")
                    Qry_GroupBy = Qry_GroupBy & " and "
                    gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy & Qry_GroupBy
                Catch ex As Exception

                End Try


            Next
            ' Removes the final " and ". For example, "Where [A]='x' and " becomes "Where [A]='x'
            ' ", because each TrimEnd strips one trailing character set in turn.
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd(" ")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("d")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("n")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("a")
        End If
    End Sub

    ''' <summary>
    ''' Formats numbers with the "R" format in the invariant culture, so the decimal separator is
    ''' always "." whatever the locale; 2.5 becomes 2.5. A non-numeric value falls back to a quoted
    ''' string, so it's becomes 'it''s'.
    ''' </summary>
    Private Function NumericLiteral(value As Object) As String
        If IsNumeric(value) Then
            Return CDbl(value).ToString("R", CultureInfo.InvariantCulture)
        End If
        Return "'" & Replace(CStr(value), "'", "''") & "'"
    End Function

End Class
