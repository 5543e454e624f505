' For each row of a grouped result grid, runs a drill-down query for the matching source rows,
' works out count, sum, average, maximum and minimum of the second field, and keeps or drops the
' group under an optional variance threshold. Kept groups add their figures to the Ary_ lists and
' pass their rows to Insert_Into_Table_for_TrendLine. AddGroupByClauseForDrillDown writes each
' row's group-by conditions into gDGVcurrentValueGroupBy, which the query then uses, so it must
' run before that row's query is built. State passes through GlobalVariable1 (CelValue, Ds1,
' gReFirstFld, gReSecFld, gReGroupBy, gReActualcond) and CntValue, so these must be set before the
' call.
Partial Public Class Frm_SalesReg_Basic
    Inherits Form

    Private Function Extract_Result_from_CDs(ByVal DataGridView1 As DataGridView) As DataSet
        ' The function name is the return variable, so an error still returns a DataSet, possibly
        ' with no tables.
        Extract_Result_from_CDs = New DataSet
        Try
            Dim Fields_Name As String = Nothing

            Try
                ' When no display fields are chosen, the ordered list is used if it matches the
                ' full list in count. For example, 5 and 5 picks the ordered list, while 5 and 3
                ' picks all fields.
                If GlobalVariable1.gRESelFld_ToDis.Count = 0 Then
                    If GlobalVariable1.gCFAllFields.Count = GlobalVariable1.gCFOrderFields.Count Then
                        For i As Integer = 0 To GlobalVariable1.gCFOrderFields.Count - 1

                            Fields_Name &= "[" & GlobalVariable1.gCFOrderFields(i) & "],"
                        Next
                    Else
                        For i As Integer = 0 To GlobalVariable1.gCFAllFields.Count - 1

                            Fields_Name &= "[" & GlobalVariable1.gCFAllFields(i) & "],"
                        Next
                    End If

                Else
                    For i As Integer = 0 To GlobalVariable1.gRESelFld_ToDis.Count - 1

                        ' Both branches build the same bracketed text.
                        If GlobalVariable1.gCFDate.Contains(GlobalVariable1.gRESelFld_ToDis(i).ToString) Then

                            Fields_Name += "[" + GlobalVariable1.gRESelFld_ToDis(i).ToString + "],"
                        Else

                            Fields_Name += "[" + GlobalVariable1.gRESelFld_ToDis(i).ToString + "],"
                        End If
                    Next
                End If

                ' "[A],[B]," becomes "[A],[B]". If no field was added, Fields_Name is Nothing, the
                ' trim throws, and the catch keeps it as Nothing.
                Fields_Name = Fields_Name.TrimEnd(",")
            Catch ex As Exception
            End Try

            ' This table is reset on each call and becomes the only table returned.
            GlobalVariable1.SamplingDataAdapter = New DataTable
            Dim C_value As Object = Nothing
            For k = 0 To DataGridView1.Rows.Count - 1
                GlobalVariable1.CelValue = DataGridView1.Rows(k).Cells(0).Value
                C_value = DataGridView1.Rows(k).Cells(0).Value
                Dim str As String = Nothing


                AddGroupByClauseForDrillDown(k, DataGridView1)
                ' The clause is lowercased, values included, and only its first "where" becomes "
                ' and " so that it can follow the query's own WHERE. For example, "Where
                ' LCASE([Party])='X'" becomes " and  lcase([party])='x'".
                GlobalVariable1.gDGVcurrentValueGroupBy = Replace(LCase(GlobalVariable1.gDGVcurrentValueGroupBy), "where", " and ", 1, 1)

                Try
                    ' A value that is not a string, such as a number or DBNull, has no trim method
                    ' here, so the exception is swallowed and the value is kept as it was.
                    GlobalVariable1.CelValue = GlobalVariable1.CelValue.trim
                Catch ex As Exception

                End Try

                Try


                    ' The date test comes before the numeric test. Text values have quotes
                    ' doubled, so O'Brien becomes 'O''Brien', and numbers are put in without
                    ' quotes.
                    If GlobalVariable1.CelValue = Nothing Then
                        str = "Select  " & Fields_Name & " from [" & GlobalVariable1.tabname & "] WHERE " & GlobalVariable1.gReFirstFld & " Is Null " & Replace(GlobalVariable1.gReActualcond, "WHERE", " and ") & " " & GlobalVariable1.gDGVcurrentValueGroupBy

                    ElseIf IsDate(GlobalVariable1.CelValue) Then

                        str = "Select  " & Fields_Name & " from [" & GlobalVariable1.tabname & "] WHERE  format(" & GlobalVariable1.gReFirstFld & ",""dd/mm/yyyy"")= Format('" & Replace(CStr(GlobalVariable1.CelValue), "'", "''") & "',""dd/mm/yyyy"")" & Replace(GlobalVariable1.gReActualcond, "WHERE", " and ") & " " & GlobalVariable1.gDGVcurrentValueGroupBy

                    ElseIf IsNumeric(GlobalVariable1.CelValue) Then

                        str = "Select  " & Fields_Name & " from [" & GlobalVariable1.tabname & "] WHERE " & GlobalVariable1.gReFirstFld & " = " & GlobalVariable1.CelValue & " " & Replace(GlobalVariable1.gReActualcond, "WHERE", " and ") & " " & GlobalVariable1.gDGVcurrentValueGroupBy
                    Else
                        str = "Select  " & Fields_Name & " from [" & GlobalVariable1.tabname & "] WHERE " & GlobalVariable1.gReFirstFld & " = '" & Replace(CStr(GlobalVariable1.CelValue), "'", "''") & "' " & Replace(GlobalVariable1.gReActualcond, "WHERE", " and ") & " " & GlobalVariable1.gDGVcurrentValueGroupBy
                    End If
                    GlobalVariable1.Ds1 = GlobalVariable1.FillDataset(str, CommandType.Text, Nothing)

                Catch ex As Exception

                End Try

                Try
                    Dim count As String = Nothing
                    Dim sumvalue As String = Nothing

                    Dim avgvalue As String = Nothing
                    Dim maxvalue As String = Nothing
                    Dim minvalue As String = Nothing

                    Try
                        ' The aggregate uses the bare name and the filter keeps the brackets, so
                        ' "[Amount]" gives Count(Amount) with "[Amount] IS NOT NULL". A failure
                        ' leaves only this figure Nothing.
                        count = GlobalVariable1.Ds1.Tables(0).Compute("Count(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        sumvalue = GlobalVariable1.Ds1.Tables(0).Compute("Sum(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try

                    Try
                        avgvalue = GlobalVariable1.Ds1.Tables(0).Compute("Avg(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL")

                    Catch ex As Exception
                    End Try
                    Try
                        maxvalue = GlobalVariable1.Ds1.Tables(0).Compute("Max(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try
                    Try
                        minvalue = GlobalVariable1.Ds1.Tables(0).Compute("Min(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                    End Try

                    Dim varvalue As String = Nothing
                    Try
                        ' Spread as a percentage of the minimum: maximum 150 and minimum 100 give
                        ' (50*100)/100 = 50.
                        varvalue = ((maxvalue - minvalue) * 100) / minvalue
                    Catch ex As Exception
                    End Try

                    Try
                        If GlobalVariable1.DB_Trendline12 = "Variance" Then

                            ' A group is kept only when its spread is strictly above the
                            ' threshold, or when the threshold is "0". Because Or evaluates both
                            ' sides, CDbl(varvalue) still runs when the threshold is "0", and if
                            ' it fails, the row is skipped by the outer catch.
                            If CDbl(varvalue) > CDbl(GlobalVariable1.DB_Trendline13) Or GlobalVariable1.DB_Trendline13 = "0" Then
                                Try
                                    ' The seven lists are appended in step, so the same index
                                    ' refers to the same group in each. CntValue holds the last
                                    ' group-by value read for this row.
                                    Ary_Cond.Add(C_value)
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(count)
                                    Ary_Sum.Add(sumvalue)
                                    Ary_Avg.Add(avgvalue)
                                    Ary_Min.Add(minvalue)
                                    Ary_Max.Add(maxvalue)

                                Catch ex As Exception

                                End Try

                                ' This call is outside the inner Try, so if it throws, the rest of
                                ' this row is skipped.
                                GlobalVariable1.Insert_Into_Table_for_TrendLine(GlobalVariable1.Ds1)
                            End If

                        Else
                            Try
                                Ary_Cond.Add(C_value)
                                Ary_Cond1.Add(CntValue)

                                Ary_Count.Add(count)
                                Ary_Sum.Add(sumvalue)
                                Ary_Avg.Add(avgvalue)
                                Ary_Min.Add(minvalue)
                                Ary_Max.Add(maxvalue)
                            Catch ex As Exception

                            End Try
                            GlobalVariable1.Insert_Into_Table_for_TrendLine(GlobalVariable1.Ds1)

                        End If
                    Catch ex As Exception


                    End Try

                Catch ex As Exception

                End Try

            Next
            Extract_Result_from_CDs.Tables.Add(GlobalVariable1.SamplingDataAdapter)
        Catch ex As Exception


        End Try
        Return Extract_Result_from_CDs
    End Function
    Private Sub AddGroupByClauseForDrillDown(ByVal selRowNum As Integer, ByVal DataGridView1 As DataGridView)
        Dim RGrpby As String = Nothing

        ' Cleared first, so with no group-by fields the clause stays Nothing and adds nothing to
        ' the query.
        GlobalVariable1.gDGVcurrentValueGroupBy = Nothing
        Try
            ' The trimmed value is stored back into the shared gReGroupBy.
            GlobalVariable1.gReGroupBy = GlobalVariable1.gReGroupBy.TrimEnd(",")
        Catch ex As Exception
        End Try
        If GlobalVariable1.gReGroupBy <> Nothing Then

            GlobalVariable1.gDGVcurrentValueGroupBy = "Where "
            ' Bracket-free names are used to find grid columns, and the bracketed names are used
            ' in SQL. For example, "[Party],[Date]" looks up "Party" and writes "[Party]".
            Dim GrNoBr As String = GlobalVariable1.gReGroupBy.ToString().Replace("[", "")
            GrNoBr = GrNoBr.Replace("]", "")
            Dim nGrpByArr As String() = GrNoBr.Split(",")

            Dim grpByArr As String() = GlobalVariable1.gReGroupBy.Split(",")
            For i As Integer = 0 To grpByArr.Count - 1
                RGrpby = Nothing
                ' CntValue is a class field, so after the loop it holds the last group-by value.
                CntValue = DataGridView1.Rows(selRowNum).Cells(Trim(nGrpByArr.GetValue(i).ToString)).Value

                ' A field that is not character, date or numeric leaves RGrpby Nothing, so TrimEnd
                ' throws and the catch adds nothing for that field.
                If GlobalVariable1.IsCharacterField(grpByArr.GetValue(i).ToString) Then
                    If IsDBNull(CntValue) Then
                        RGrpby = RGrpby & "LCASE(" & grpByArr.GetValue(i).ToString & ") IS NULL"

                    Else

                        RGrpby = RGrpby & "LCASE(" & grpByArr.GetValue(i).ToString & ")='" & Replace(CStr(CntValue), "'", "''") & "',"
                    End If

                ElseIf GlobalVariable1.isDateField(grpByArr.GetValue(i).ToString) Then

                    If IsDBNull(CntValue) Then
                        RGrpby = RGrpby & grpByArr.GetValue(i).ToString & " IS NULL"


                    Else
                        ' Group-by dates are formatted as mm/dd/yyyy, while the primary field's
                        ' dates are compared as dd/mm/yyyy.
                        RGrpby = RGrpby & grpByArr.GetValue(i).ToString & " = format('" & Replace(CStr(CntValue), "'", "''") & "','mm/dd/yyyy'),"
                    End If


                ElseIf GlobalVariable1.isNumericField(grpByArr.GetValue(i).ToString) Then

                    If IsDBNull(CntValue) Then
                        RGrpby = RGrpby & grpByArr.GetValue(i).ToString & " IS NULL"

                    Else

                        RGrpby = RGrpby & grpByArr.GetValue(i).ToString & "=" & If(IsNumeric(CntValue), CStr(CntValue), "'" & Replace(CStr(CntValue), "'", "''") & "'") & ","
                    End If


                End If

                Try
                    RGrpby = RGrpby.TrimEnd(",")
                    ' Two fields give "Where [A] IS NULL and LCASE([B])='x' and ".
                    RGrpby = RGrpby & " and "
                    GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy & RGrpby
                Catch ex As Exception
                End Try
            Next

            ' These trims remove the trailing " and ", one character set at a time: "... and "
            ' becomes "... and", then "... an", then "... a", then "... ".
            GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy.TrimEnd(" ")
            GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy.TrimEnd("d")
            GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy.TrimEnd("n")
            GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy.TrimEnd("a")


        End If

    End Sub
End Class
