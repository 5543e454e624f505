' For each row of a summary grid, builds a drill-down query that selects the detail records
' matching the row's first-column value and its group-by column values, then aggregates a second
' field over those records. AddGroupByClauseForDrillDown must run before each row's query, because
' it writes that row's extra conditions into the shared gDGVcurrentValueGroupBy and its last
' group-by cell into CntValue. Per-row results go into parallel Ary_ lists and to
' Insert_Into_Table_for_TrendLine, optionally filtered by the spread between maximum and minimum.
' Exceptions are swallowed throughout, so a failing row is skipped or partly recorded rather than
' stopping the run.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Printing
Imports WINCER_Tab.CustomTabControl
Imports Mixpanel
Imports Microsoft.Office.Interop.Outlook
Imports Newtonsoft.Json

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Untyped, so it can hold any cell value. AddGroupByClauseForDrillDown sets it to the current
    ''' row's value in the last group-by column, and the row loop then records it in Ary_Cond1. With
    ''' no group-by columns it keeps the value from an earlier call.
    ''' </summary>
    Dim CntValue

    ''' <summary>
    ''' The returned DataSet holds only the table created before the row loop; the aggregates
    ''' themselves are returned through the Ary_ lists.
    ''' </summary>
    Private Function Extract_Result_from_CDs(ByVal DataGridView1 As DataGridView) As DataSet

        Extract_Result_from_CDs = New DataSet
        Dim str1 As String
        Try
            str1 = ""
            Try

                ' Picks the selected display fields if any exist. Otherwise it uses the ordered
                ' field list when its count matches the full list, and the full list when it does
                ' not. Each name is bracketed, and a failure here leaves str1 with whatever was
                ' built so far.
                If gRESelFld_ToDis.Count = 0 Then
                    If gCFAllFields.Count = gCFOrderFields.Count Then
                        For x As Integer = 0 To gCFOrderFields.Count - 1
                            str1 = str1 & "[" & gCFOrderFields(x) & "],"
                        Next
                    Else
                        For x As Integer = 0 To gCFAllFields.Count - 1
                            str1 = str1 & "[" & gCFAllFields(x) & "],"
                        Next
                    End If
                Else
                    For x As Integer = 0 To gRESelFld_ToDis.Count - 1
                        If gCFDate.Contains(gRESelFld_ToDis.Item(x).ToString) Then
                            str1 = str1 & "[" & gRESelFld_ToDis.Item(x).ToString & "],"
                        Else
                            str1 = str1 & "[" & gRESelFld_ToDis.Item(x).ToString & "],"
                        End If
                    Next
                End If
                ' For example, "[A],[B]," becomes "[A],[B]".
                str1 = str1.TrimEnd(",")
            Catch ex As Exception
            End Try
            SamplingDataAdapter = New System.Data.DataTable
            For i As Integer = 0 To DataGridView1.Rows.Count - 1

                CelValue = DataGridView1.Rows(i).Cells(0).Value
                Dim xGroupCond = DataGridView1.Rows(i).Cells(0).Value
                Dim SQLstr As String = Nothing
                AddGroupByClauseForDrillDown(i, DataGridView1)
                ' Turns "Where x and y" into " and x and y" so it can follow the first-column
                ' condition. The whole clause is lowercased, quoted values included, which pairs
                ' with the LCASE wrapping used on character columns.
                gDGVcurrentValueGroupBy = Replace(LCase(gDGVcurrentValueGroupBy), "where", " and ", 1, 1)
                Try
                    ' Trim throws for values that are not strings, such as numbers or DBNull, and
                    ' the value is then kept unchanged.
                    CelValue = CelValue.trim
                Catch ex As Exception
                End Try
                Try
                    ' Null matches with IS NULL. A date compares both sides formatted as
                    ' dd/mm/yyyy. A number goes in unquoted. Anything else is quoted with its
                    ' quotes doubled, so O'Neil becomes 'O''Neil'. Only an upper-case WHERE in
                    ' gReActualcond is replaced, since Replace is case-sensitive by default.
                    If IsDBNull(CelValue) OrElse CelValue = Nothing Then
                        SQLstr = "Select  " & str1 & " from [" & tabname & "] WHERE " & gReFirstFld & " Is Null " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                    Else
                        If IsDate(CelValue) Then
                            SQLstr = "Select  " & str1 & " from [" & tabname & "] WHERE  format(" & gReFirstFld & ",""dd/mm/yyyy"")= Format('" & Replace(CStr(CelValue), "'", "''") & "',""dd/mm/yyyy"")" & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        ElseIf IsNumeric(CelValue) Then
                            SQLstr = "Select  " & str1 & " from [" & tabname & "] WHERE " & gReFirstFld & " = " & CelValue & " " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        Else
                            SQLstr = "Select  " & str1 & " from [" & tabname & "] WHERE " & gReFirstFld & " = '" + Replace(Convert.ToString(CelValue), "'", "''") + "' " + Replace(gReActualcond, "WHERE", " and ") + " " & gDGVcurrentValueGroupBy
                        End If
                    End If
                    Ds1 = FillDataset(SQLstr, CommandType.Text, Nothing)
                Catch ex As Exception
                    ' A failed query skips the row entirely, so nothing is recorded for it.
                    Continue For
                End Try
                Try
                    Dim Ivar_COUNT As String = Nothing
                    Dim Ivar_SUM As String = Nothing
                    Dim Ivar_MAX As String = Nothing
                    Dim Ivar_MIN As String = Nothing
                    Dim Ivar_AVG As String = Nothing
                    Try
                        ' Each aggregate covers only rows where gReSecFld is not null. Brackets
                        ' are stripped inside the aggregate expression but kept in the filter, and
                        ' a failing aggregate leaves its variable as Nothing.
                        Ivar_COUNT = Ds1.Tables(0).Compute("Count(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        Ivar_SUM = Ds1.Tables(0).Compute("Sum(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        Ivar_AVG = Ds1.Tables(0).Compute("Avg(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        Ivar_MAX = Ds1.Tables(0).Compute("Max(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        Ivar_MIN = Ds1.Tables(0).Compute("Min(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Dim var_Variance As String = Nothing
                    Try
                        ' Gives the percentage spread relative to the minimum: a maximum of 150
                        ' and a minimum of 100 give 50.
                        var_Variance = ((Ivar_MAX - Ivar_MIN) * 100) / Ivar_MIN
                    Catch ex As Exception
                    End Try
                    Try
                        ' In Variance mode a threshold of "20" keeps a row with variance 50 and
                        ' drops one with 10, while "0" keeps every row. Any other mode keeps every
                        ' row.
                        If DB_Trendline12 = "Variance" Then
                            If CDbl(var_Variance) > CDbl(DB_Trendline13) Or DB_Trendline13 = "0" Then
                                Try
                                    ' The lists are filled side by side, so one row's values share
                                    ' the same position in each list.
                                    Ary_Cond.Add(xGroupCond)
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(Ivar_COUNT)
                                    Ary_Sum.Add(Ivar_SUM)
                                    Ary_Avg.Add(Ivar_AVG)
                                    Ary_Min.Add(Ivar_MIN)
                                    Ary_Max.Add(Ivar_MAX)
                                Catch ex As Exception
                                End Try
                                Insert_Into_Table_for_TrendLine(Ds1)
                            End If
                        Else
                            Try
                                Ary_Cond.Add(xGroupCond)
                                Ary_Cond1.Add(CntValue)
                                Ary_Count.Add(Ivar_COUNT)
                                Ary_Sum.Add(Ivar_SUM)
                                Ary_Avg.Add(Ivar_AVG)
                                Ary_Min.Add(Ivar_MIN)
                                Ary_Max.Add(Ivar_MAX)
                            Catch ex As Exception
                            End Try
                            Insert_Into_Table_for_TrendLine(Ds1)
                        End If
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                End Try
            Next
            ' The table is added even when the loop ended early through an exception.
            Extract_Result_from_CDs.Tables.Add(SamplingDataAdapter)
        Catch ex As Exception
        End Try
        Return Extract_Result_from_CDs
    End Function

    ''' <summary>
    ''' Rebuilds gDGVcurrentValueGroupBy as "Where" followed by one condition per group-by column,
    ''' taking each value from row selRowNum. It leaves Nothing when gReGroupBy is empty.
    ''' </summary>
    Private Sub AddGroupByClauseForDrillDown(ByVal selRowNum As Integer, ByVal DataGridView1 As DataGridView)
        Dim strCurRowGroupBy As String = Nothing
        gDGVcurrentValueGroupBy = Nothing
        Try
            ' Removing the trailing comma stops the split from producing an empty final name.
            gReGroupBy = gReGroupBy.TrimEnd(",")
        Catch ex As Exception
        End Try
        If gReGroupBy <> Nothing Then
            gDGVcurrentValueGroupBy = "Where "

            Dim chrArray As String()

            ' chrArray holds bracket-free names used to look up grid cells, and stringArray keeps
            ' the bracketed names for the SQL.
            Dim str3 As String = gReGroupBy.ToString().Replace("[", "")
            str3 = str3.Replace("]", "")
            chrArray = str3.Split(New Char() {","c})


            Dim stringArray As String() = gReGroupBy.Split(New Char() {","c})
            For i As Integer = 0 To stringArray.Count - 1
                strCurRowGroupBy = Nothing
                CntValue = DataGridView1.Rows(selRowNum).Cells(Trim(chrArray.GetValue(i).ToString())).Value

                ' Character columns compare through LCASE, date columns through format mm/dd/yyyy,
                ' and numeric columns unquoted unless the value does not look numeric. A column
                ' matching none of these adds only " and ".
                If IsCharacterField(stringArray.GetValue(i).ToString) Then
                    If IsDBNull(CntValue) Then
                        strCurRowGroupBy = strCurRowGroupBy & "LCASE(" & stringArray.GetValue(i).ToString & ") IS NULL"
                    Else
                        strCurRowGroupBy = strCurRowGroupBy & "LCASE(" & stringArray.GetValue(i).ToString & ")='" & Replace(Convert.ToString(CntValue), "'", "''") & "',"
                    End If
                ElseIf isDateField(stringArray.GetValue(i).ToString) Then

                    If IsDBNull(CntValue) Then
                        strCurRowGroupBy = strCurRowGroupBy & stringArray.GetValue(i).ToString & " IS NULL"
                    Else
                        strCurRowGroupBy = strCurRowGroupBy & stringArray.GetValue(i).ToString & " = format('" & Replace(CStr(CntValue), "'", "''") & "'" & ",'mm/dd/yyyy'),"
                    End If
                ElseIf isNumericField(stringArray.GetValue(i).ToString) Then
                    If IsDBNull(CntValue) Then
                        strCurRowGroupBy = strCurRowGroupBy & stringArray.GetValue(i).ToString & " IS NULL"
                    Else
                        If IsNumeric(CntValue) Then
                            strCurRowGroupBy = strCurRowGroupBy & stringArray.GetValue(i).ToString & "=" & CntValue & ","
                        Else
                            strCurRowGroupBy = strCurRowGroupBy & stringArray.GetValue(i).ToString & "='" & Replace(CStr(CntValue), "'", "''") & "',"
                        End If
                    End If
                End If
                Try
                    ' The trailing comma of each condition is replaced by " and ".
                    strCurRowGroupBy = strCurRowGroupBy.TrimEnd(",")
                    strCurRowGroupBy = strCurRowGroupBy & " and "
                    gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy & strCurRowGroupBy
                Catch ex As Exception
                End Try
            Next
            ' Strips the final " and ". For "[Region],[Year]" with North and 2020, the clause
            ' "Where LCASE([Region])='North' and [Year]=2020 and " ends as "Where
            ' LCASE([Region])='North' and [Year]=2020". Each TrimEnd removes every repeat of its
            ' character at the end, not just one.
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd(" ")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("d")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("n")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("a")
        End If
    End Sub


End Class
