' Builds a drill-down result for each row of a grid by turning the row's first-cell value and its
' group-by cell values into a filtered SELECT. The SELECT runs through FillDataset, and Min, Max,
' Count, Sum and Avg are computed over one measure column of what it returns.
' Extract_Result_from_CDs must call AddGroupByClauseForDrillDown for each row before building that
' row's query, because the two methods pass the filter text through gDGVcurrentValueGroupBy. The
' last group-by cell value is passed back through the CntValue field. Each row's results are
' appended to the parallel Ary_ lists and handed to Insert_Into_Table_for_TrendLine.
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports System.Management
Imports System.Drawing
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Math

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits Form

#Region "Variable Declarations"

    ''' <summary>
    ''' Holds the last group-by cell value read by AddGroupByClauseForDrillDown for the current row;
    ''' Extract_Result_from_CDs stores it in Ary_Cond1.
    ''' </summary>
    Dim CntValue


#End Region

#Region "Extract_Result_from_CDs "

    ''' <summary>
    ''' Runs one query per grid row and keeps the row when the trend rule in DB_Trendline12 and
    ''' DB_Trendline13 allows it. Any failure inside a row moves on without raising.
    ''' </summary>
    Private Function Extract_Result_from_CDs(ByVal DataGridView1 As DataGridView) As DataSet
        Dim dsDrillDown As New DataSet

        Try


            Dim tmpReCompleteFldDr As String = Nothing
            Try
                ' Picks the column list. With no selected display fields it uses gCFOrderFields
                ' when that list has as many entries as gCFAllFields, otherwise gCFAllFields. For
                ' fields A and B the list becomes "[A],[B]" once the trailing comma is trimmed.
                If (gRESelFld_ToDis.Count = 0) Then
                    If gCFAllFields.Count = gCFOrderFields.Count Then
                        For j As Integer = 0 To gCFOrderFields.Count - 1
                            tmpReCompleteFldDr = tmpReCompleteFldDr & "[" & gCFOrderFields(j) & "],"
                        Next
                    Else
                        For j As Integer = 0 To gCFAllFields.Count - 1
                            tmpReCompleteFldDr = tmpReCompleteFldDr & "[" & gCFAllFields(j) & "],"
                        Next
                    End If

                Else
                    ' Date and non-date selected fields are bracketed the same way.
                    For j As Integer = 0 To gRESelFld_ToDis.Count - 1
                        If (gCFDate.Contains(gRESelFld_ToDis(j).ToString())) Then
                            tmpReCompleteFldDr = tmpReCompleteFldDr & "[" & gRESelFld_ToDis(j).ToString() & "],"

                        Else
                            tmpReCompleteFldDr = tmpReCompleteFldDr & "[" & gRESelFld_ToDis(j).ToString() & "],"
                        End If
                    Next
                End If
                tmpReCompleteFldDr = tmpReCompleteFldDr.TrimEnd(",")
            Catch ex As Exception

            End Try

            ' Build the top level dataset which gathers information at the Break Level.
            SamplingDataAdapter = New DataTable
            For intc As Integer = 0 To DataGridView1.Rows.Count - 1
                ' The first cell holds the break value that is matched against gReFirstFld.
                CelValue = DataGridView1.Rows(intc).Cells(0).Value
                Dim CntValue_AS = DataGridView1.Rows(intc).Cells(0).Value
                Dim tmp_LoadQuery As String = Nothing
                AddGroupByClauseForDrillDown(intc, DataGridView1)
                ' The clause is lowercased, including its quoted values, and only its first
                ' "where" is replaced. The group-by filter then joins the WHERE already in the
                ' query with " and ".
                gDGVcurrentValueGroupBy = Replace(LCase(gDGVcurrentValueGroupBy), "where", " and ", 1, 1)

                Try
                    CelValue = CelValue.trim()
                Catch ex As Exception
                    Dim ex1 As Exception = ex

                End Try

                Try
                    ' An empty break value is matched with IS NULL rather than with equality.
                    If CelValue = Nothing Then

                        tmp_LoadQuery = "Select  " & tmpReCompleteFldDr & " from [" & tabname & "] WHERE " & gReFirstFld & " Is Null " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy

                    Else
                        If IsDate(CelValue) Then
                            ' Dates are compared through format on both sides, so only the day,
                            ' month and year have to agree.
                            tmp_LoadQuery = "Select  " & tmpReCompleteFldDr & " from [" & tabname & "]" & " WHERE " & " format(" & gReFirstFld & ",""dd/mm/yyyy"")" & "= " & "Format(" & "'" & Replace(CStr(CelValue), "'", "''") & "'" & ",""dd/mm/yyyy""" & ")" & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy

                        ElseIf (IsNumeric(CelValue)) Then
                            ' Numeric values are put into the query unquoted; text values at the
                            ' next branch are quoted, with apostrophes doubled.
                            tmp_LoadQuery = "Select  " & tmpReCompleteFldDr & " from [" & tabname & "] WHERE " & gReFirstFld & " = " & CStr(CelValue) & " " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        Else
                            tmp_LoadQuery = "Select  " & tmpReCompleteFldDr & " from [" & tabname & "] WHERE " & gReFirstFld & " = " & "'" & Replace(CStr(CelValue), "'", "''") & "'" & " " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        End If
                    End If
                    Ds1 = FillDataset(tmp_LoadQuery, CommandType.Text, Nothing)

                Catch ex As Exception
                    Dim ex1 As Exception = ex
                    ' Ds1 still holds the previous row's data, so this row is skipped.
                    Continue For
                End Try

                Try
                    Dim tmp_count As String = Nothing
                    Dim tmp_Sum As String = Nothing

                    Dim tmp_Avg As String = Nothing
                    Dim tmp_Min As String = Nothing
                    Dim tmp_Max As String = Nothing
                    Dim tmp_Calculation As String = Nothing

                    Try

                        ' The aggregate expression uses the measure name without brackets, while
                        ' the filter keeps them. Each aggregate sits in its own Try, so one that
                        ' fails stays Nothing and the others still run.
                        tmp_count = Ds1.Tables(0).Compute("Count(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")

                    Catch ex As Exception
                        Dim ex1 As Exception = ex
                    End Try
                    Try

                        tmp_Sum = Ds1.Tables(0).Compute("Sum(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                        Dim ex1 As Exception = ex
                    End Try

                    Try

                        tmp_Avg = Ds1.Tables(0).Compute("Avg(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                        Dim ex1 As Exception = ex
                    End Try
                    Try

                        tmp_Max = Ds1.Tables(0).Compute("Max(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                        Dim ex1 As Exception = ex
                    End Try

                    Try

                        tmp_Min = Ds1.Tables(0).Compute("Min(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")
                    Catch ex As Exception
                        Dim ex1 As Exception = ex
                    End Try
                    tmp_Calculation = Nothing

                    Try

                        ' Gives the percentage spread of Max over Min. For example, Max 150 and
                        ' Min 100 give (50 * 100) / 100 = 50.
                        tmp_Calculation = (((CDbl(tmp_Max) - CDbl(tmp_Min)) * 100) / CDbl(tmp_Min))
                    Catch ex As Exception
                        Dim ex1 As Exception = ex
                    End Try

                    Try
                        If DB_Trendline12 = "Variance" Then
                            ' In Variance mode a row is kept only when its spread is above the
                            ' DB_Trendline13 threshold, or when that threshold is "0", which keeps
                            ' every row. Any other mode keeps every row.
                            If CDbl(tmp_Calculation) > CDbl(DB_Trendline13) Or DB_Trendline13 = "0" Then
                                Try
                                    ' The seven lists gain one entry each per kept row, so a
                                    ' single index lines up a row's condition values and
                                    ' aggregates.
                                    Ary_Cond.Add(CntValue_AS)
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(tmp_count)
                                    Ary_Sum.Add(tmp_Sum)
                                    Ary_Avg.Add(tmp_Avg)
                                    Ary_Min.Add(tmp_Min)
                                    Ary_Max.Add(tmp_Max)
                                Catch ex As Exception
                                    Dim ex1 As Exception = ex
                                End Try
                                Insert_Into_Table_for_TrendLine(Ds1)
                            End If
                        Else
                            Try
                                Ary_Cond.Add(CntValue_AS)
                                Ary_Cond1.Add(CntValue)
                                Ary_Count.Add(tmp_count)
                                Ary_Sum.Add(tmp_Sum)
                                Ary_Avg.Add(tmp_Avg)
                                Ary_Min.Add(tmp_Min)
                                Ary_Max.Add(tmp_Max)
                            Catch ex As Exception
                                Dim ex1 As Exception = ex
                            End Try
                            Insert_Into_Table_for_TrendLine(Ds1)
                        End If
                    Catch ex As Exception
                        Dim ex1 As Exception = ex

                    End Try

                Catch ex As Exception
                    Dim ex1 As Exception = ex
                End Try


            Next
            ' Adds the table created before the loop to the result. If an error reaches the outer
            ' Catch before this line, the returned dataset has no tables.
            dsDrillDown.Tables.Add(SamplingDataAdapter)
        Catch ex As Exception
            Dim Ex1 As Exception = ex

        End Try


        Return dsDrillDown


    End Function


#End Region

#Region "function to add the Group By clause to the fields"


    ''' <summary>
    ''' Builds, in gDGVcurrentValueGroupBy, a "Where ..." fragment that ties every group-by column
    ''' to its value in row selRowNum. It leaves the field Nothing when gReGroupBy is empty.
    ''' </summary>
    Private Sub AddGroupByClauseForDrillDown(ByVal selRowNum As Integer, ByVal DataGridView1 As DataGridView)
        Dim gDGVvalueGroupBy As String = Nothing

        gDGVcurrentValueGroupBy = Nothing

        Try

            gReGroupBy = gReGroupBy.TrimEnd(",")

        Catch ex As Exception

        End Try

        If gReGroupBy <> Nothing Then

            gDGVcurrentValueGroupBy = "Where "
            ' Bracket-free names find the grid columns, while arr keeps the brackets for the SQL.
            ' For example, "[Cat],[Geo]" gives {"Cat","Geo"} and {"[Cat]","[Geo]"}.
            Dim StrvaluesCat As String = gReGroupBy.ToString.Replace("[", "")

            StrvaluesCat = StrvaluesCat.Replace("]", "")
            Dim arrCatGeo() As String
            arrCatGeo = StrvaluesCat.Split(",")

            Dim arr() As String = gReGroupBy.Split(",")

            Dim selValueIndex As Integer

            For selValueIndex = 0 To arr.Count - 1
                gDGVvalueGroupBy = Nothing
                ' CntValue is overwritten on each pass, so after the loop it holds the last
                ' group-by column's value.
                CntValue = DataGridView1.Rows.Item(selRowNum).Cells(Trim(DirectCast(arrCatGeo.GetValue(selValueIndex), String))).Value



                ' Character columns are compared in lowercase through LCASE. Date and numeric
                ' columns are handled by the branches below.
                If IsCharacterField(DirectCast(arr.GetValue(selValueIndex), String)) = True Then
                    If IsDBNull(CntValue) Then
                        gDGVvalueGroupBy = gDGVvalueGroupBy & "LCASE(" & DirectCast(arr.GetValue(selValueIndex), String) & ") IS NULL"

                    Else
                        gDGVvalueGroupBy = gDGVvalueGroupBy & "LCASE(" & DirectCast(arr.GetValue(selValueIndex), String) & ")" & "='" & Replace(CStr(CntValue), "'", "''") & "'" & ","

                    End If
                ElseIf isDateField(DirectCast(arr.GetValue(selValueIndex), String)) = True Then
                    If IsDBNull(CntValue) Then
                        gDGVvalueGroupBy = gDGVvalueGroupBy & DirectCast(arr.GetValue(selValueIndex), String) & " " & "IS NULL"

                    Else
                        ' The grid value is passed through format with month-first order before it
                        ' is compared with the date column.
                        gDGVvalueGroupBy = gDGVvalueGroupBy & DirectCast(arr.GetValue(selValueIndex), String) & " " & "=" & " format(" & "'" & Replace(CStr(CntValue), "'", "''") & "'" & ",'mm/dd/yyyy'),"

                    End If

                ElseIf isNumericField(DirectCast(arr.GetValue(selValueIndex), String)) = True Then
                    If IsDBNull(CntValue) Then
                        gDGVvalueGroupBy = gDGVvalueGroupBy & DirectCast(arr.GetValue(selValueIndex), String) & " " & "IS NULL"
                    Else
                        ' A numeric column whose cell is not numeric is compared as quoted text.
                        If IsNumeric(CntValue) Then
                            gDGVvalueGroupBy = gDGVvalueGroupBy & DirectCast(arr.GetValue(selValueIndex), String) & "=" & CntValue & ","
                        Else
                            gDGVvalueGroupBy = gDGVvalueGroupBy & DirectCast(arr.GetValue(selValueIndex), String) & "=" & "'" & Replace(CStr(CntValue), "'", "''") & "'" & ","
                        End If

                    End If
                End If
                ' Each term loses its own trailing comma and gains " and ", so the terms chain
                ' together.
                Try

                    gDGVvalueGroupBy = gDGVvalueGroupBy.TrimEnd(",")
                    gDGVvalueGroupBy = gDGVvalueGroupBy & " and "
                    gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy & gDGVvalueGroupBy
                Catch ex As Exception

                End Try

            Next

            ' These trims remove the final " and ". For example, "Where x=1 and " becomes "Where
            ' x=1 and", then loses its d, n and a in turn, ending as "Where x=1 ".
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd(" ")

            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("d")

            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("n")

            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("a")

        End If

    End Sub

#End Region

End Class
