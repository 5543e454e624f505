' Runs one drill-down query per row of the given grid and returns a DataSet holding the table that
' GlobalVariable1.SamplingDataAdapter points to. That table is reset at the start of the run. For
' each row, AddGroupByClauseForDrillDown must run first, because it sets gDGVcurrentValueGroupBy
' and CntValue, which are then read back here. The query matches gReFirstFld to the row's first
' cell and applies gReActualcond and that group-by condition. Count, Sum, Avg, Max and Min of
' gReSecFld are then computed over the fetched rows. Rows that pass the optional variance filter
' go into the parallel Ary_ lists and are passed to Insert_Into_Table_for_TrendLine.
Imports System.Data.OleDb
Imports WINCER_GRD.Global_Grd
Imports WINCER_PF.Global_Peformance
Imports T_CAAT.Global_F_Upload_AR_AP
Imports T_CAAT.LoadXls
Imports T_CAAT.AnalCls
Imports System.Drawing.Text
Imports ExcelDataReader
Imports Microsoft.Office.Interop
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Web.UI
Imports System.Data.SqlClient
Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    Private Function Extract_Result_from_CDs(ByVal DataGridView1 As DataGridView) As DataSet
        Dim ds As New DataSet
        Try
            Dim strFields As String = Nothing
            Try
                ' The column list is picked in order. The user's display selection is used if it
                ' has entries. Otherwise gCFOrderFields is used when it has as many entries as
                ' gCFAllFields, and gCFAllFields when it does not. Each name is bracketed, so
                ' Amount and Date give "[Amount],[Date],".
                If GlobalVariable1.gRESelFld_ToDis.Count = 0 Then
                    If GlobalVariable1.gCFAllFields.Count = GlobalVariable1.gCFOrderFields.Count Then
                        For i As Integer = 0 To GlobalVariable1.gCFOrderFields.Count - 1
                            strFields = strFields & "[" & GlobalVariable1.gCFOrderFields(i) & "],"
                        Next
                    Else
                        For n As Integer = 0 To GlobalVariable1.gCFAllFields.Count - 1
                            strFields = strFields & "[" & GlobalVariable1.gCFAllFields(n) & "],"
                        Next
                    End If
                Else
                    For r As Integer = 0 To GlobalVariable1.gRESelFld_ToDis.Count - 1
                        If GlobalVariable1.gCFDate.Contains(GlobalVariable1.gRESelFld_ToDis(r).ToString()) Then
                            strFields = strFields & "[" & GlobalVariable1.gRESelFld_ToDis(r).ToString() & "],"
                        Else
                            strFields = strFields & "[" & GlobalVariable1.gRESelFld_ToDis(r).ToString() & "],"
                        End If
                    Next
                End If
                ' This drops the final comma. If no field was appended, strFields is still
                ' Nothing, so TrimEnd throws and the empty catch leaves it Nothing.
                strFields = strFields.TrimEnd(","c)
            Catch ex As Exception
            End Try

            GlobalVariable1.SamplingDataAdapter = New System.Data.DataTable
            For y As Integer = 0 To DataGridView1.Rows.Count - 1
                GlobalVariable1.CelValue = DataGridView1.Rows(y).Cells(0).Value
                Dim firstValue As Object = DataGridView1.Rows(y).Cells(0).Value
                Dim strQuery As String = Nothing
                ' This sets gDGVcurrentValueGroupBy for row y, starting with "Where ". It also
                ' leaves CntValue holding the cell of the last group-by field.
                AddGroupByClauseForDrillDown(y, DataGridView1)
                ' The whole clause is lowercased, values included. Its first "where " becomes "
                ' and " so it can extend the WHERE opened below. For example, "Where [Amt]=5 "
                ' becomes " and [amt]=5 ".
                GlobalVariable1.gDGVcurrentValueGroupBy = Replace(LCase(GlobalVariable1.gDGVcurrentValueGroupBy), "where ", " and ", 1, 1)
                Try
                    ' A value without a Trim member makes the late-bound call throw. The error is
                    ' swallowed and the value is used untrimmed.
                    GlobalVariable1.CelValue = GlobalVariable1.CelValue.trim()
                Catch ex As Exception
                End Try
                Try
                    ' An empty cell value is matched with Is Null. Dates are tested before
                    ' numbers. Both sides of a date are compared through Format as dd/mm/yyyy.
                    ' Numbers go in unquoted, and text goes in quoted with its quotes doubled.
                    If GlobalVariable1.CelValue = Nothing Then
                        strQuery = "Select  " & strFields & " from [" & GlobalVariable1.tabname & "] WHERE " & GlobalVariable1.gReFirstFld & " Is Null " & Replace(GlobalVariable1.gReActualcond, "WHERE", " and ") & " " & GlobalVariable1.gDGVcurrentValueGroupBy
                    Else
                        If IsDate(GlobalVariable1.CelValue) Then
                            strQuery = "Select  " & strFields & " from [" & GlobalVariable1.tabname & "] WHERE  format(" & GlobalVariable1.gReFirstFld & ",""dd/mm/yyyy"")= Format('" & EscapeSqlLiteral(GlobalVariable1.CelValue) & "',""dd/mm/yyyy"")" & Replace(GlobalVariable1.gReActualcond, "WHERE", " and ") & " " & GlobalVariable1.gDGVcurrentValueGroupBy
                        ElseIf IsNumeric(GlobalVariable1.CelValue) Then
                            strQuery = "Select  " & strFields & " from [" & GlobalVariable1.tabname & "] WHERE " & GlobalVariable1.gReFirstFld & " = " & CStr(GlobalVariable1.CelValue) & " " & Replace(GlobalVariable1.gReActualcond, "WHERE", " and ") & " " & GlobalVariable1.gDGVcurrentValueGroupBy
                        Else
                            strQuery = "Select  " & strFields & " from [" & GlobalVariable1.tabname & "] WHERE " & GlobalVariable1.gReFirstFld & " = '" + EscapeSqlLiteral(GlobalVariable1.CelValue) + "' " + Replace(GlobalVariable1.gReActualcond, "WHERE", " and ") + " " & GlobalVariable1.gDGVcurrentValueGroupBy
                        End If
                    End If
                    ' If building or running the query fails, Continue For skips this grid row,
                    ' and nothing is added for it.
                    GlobalVariable1.Ds1 = GlobalVariable1.FillDataset(strQuery, CommandType.Text, Nothing)
                Catch ex As Exception
                    Continue For
                End Try
                Try
                    Dim strCount As String = Nothing
                    Dim strSum As String = Nothing
                    Dim strMax As String = Nothing
                    Dim strMin As String = Nothing
                    Dim strAvg As String = Nothing
                    Dim strVariance As String
                    Try
                        ' Each aggregate sits in its own Try, so one failure leaves only that
                        ' value Nothing. Brackets are stripped from gReSecFld for the aggregate
                        ' expression but kept in the IS NOT NULL filter.
                        strCount = CStr(GlobalVariable1.Ds1.Tables(0).Compute("Count(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL"))
                    Catch ex As Exception
                    End Try
                    Try
                        strSum = CStr(GlobalVariable1.Ds1.Tables(0).Compute("Sum(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL"))
                    Catch ex As Exception
                    End Try
                    Try
                        strAvg = CStr(GlobalVariable1.Ds1.Tables(0).Compute("Avg(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL"))
                    Catch ex As Exception
                    End Try
                    Try
                        strMax = CStr(GlobalVariable1.Ds1.Tables(0).Compute("Max(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL"))
                    Catch ex As Exception
                    End Try
                    Try
                        strMin = CStr(GlobalVariable1.Ds1.Tables(0).Compute("Min(" & GlobalVariable1.gReSecFld.Replace("[", "").Replace("]", "") & ")", GlobalVariable1.gReSecFld & " IS NOT NULL"))
                    Catch ex As Exception
                    End Try
                    strVariance = Nothing
                    Try
                        ' This is the spread as a percentage of the minimum. With Max 150 and Min
                        ' 100, (150-100)*100/100 gives 50. If Max or Min is Nothing, the
                        ' conversion throws and strVariance stays Nothing.
                        strVariance = CStr((CDbl(strMax) - CDbl(strMin)) * 100 / CDbl(strMin))
                    Catch ex As Exception
                    End Try
                    Try
                        ' In Variance mode, a row is kept only when its spread is above the
                        ' DB_Trendline13 threshold, or when the threshold is "0". With a threshold
                        ' of 40, a spread of 50 is kept. In any other mode every row is kept.
                        If GlobalVariable1.DB_Trendline12 = "Variance" Then
                            If CDbl(strVariance) > CDbl(GlobalVariable1.DB_Trendline13) Or GlobalVariable1.DB_Trendline13 = "0" Then
                                Try
                                    ' The seven Ary_ lists grow together, so one index refers to
                                    ' the same grid row in each. firstValue is the untrimmed first
                                    ' cell, and CntValue is the last group-by value.
                                    Ary_Cond.Add(firstValue)
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(strCount)
                                    Ary_Sum.Add(strSum)
                                    Ary_Avg.Add(strAvg)
                                    Ary_Min.Add(strMin)
                                    Ary_Max.Add(strMax)
                                Catch ex As Exception
                                End Try
                                GlobalVariable1.Insert_Into_Table_for_TrendLine(GlobalVariable1.Ds1)
                            End If
                        Else
                            Try
                                Ary_Cond.Add(firstValue)
                                Ary_Cond1.Add(CntValue)
                                Ary_Count.Add(strCount)
                                Ary_Sum.Add(strSum)
                                Ary_Avg.Add(strAvg)
                                Ary_Min.Add(strMin)
                                Ary_Max.Add(strMax)
                            Catch ex As Exception
                            End Try
                            GlobalVariable1.Insert_Into_Table_for_TrendLine(GlobalVariable1.Ds1)
                        End If
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                End Try
            Next
            ' The table is added only after every row is processed. Any exception outside the
            ' per-row catches is rethrown to the caller.
            ds.Tables.Add(GlobalVariable1.SamplingDataAdapter)
        Catch ex As Exception
            Throw
        End Try
        Return ds
    End Function

    ''' <summary>
    ''' Turns the comma-separated gReGroupBy list into "Where cond and cond…" using the values in
    ''' grid row selRowNum. The result is stored in gDGVcurrentValueGroupBy, and the value read last
    ''' is left in CntValue.
    ''' </summary>
    Private Sub AddGroupByClauseForDrillDown(ByVal selRowNum As Integer, ByVal DataGridView1 As DataGridView)
        Dim strCond As String = Nothing
        GlobalVariable1.gDGVcurrentValueGroupBy = Nothing
        Try
            ' The Try is there because gReGroupBy may be Nothing. In that case, and when it is
            ' empty, the If below is skipped and the clause stays Nothing.
            GlobalVariable1.gReGroupBy = GlobalVariable1.gReGroupBy.TrimEnd(","c)
        Catch ex As Exception
        End Try
        If GlobalVariable1.gReGroupBy <> Nothing Then
            GlobalVariable1.gDGVcurrentValueGroupBy = "Where "
            Dim aryFieldNames() As String
            Dim strGroupBy As String = GlobalVariable1.gReGroupBy.ToString().Replace("[", "")
            strGroupBy = strGroupBy.Replace("]", "")
            ' Two parallel arrays are built from the same list. The unbracketed names look up grid
            ' columns, and the bracketed ones are written into the SQL.
            aryFieldNames = strGroupBy.Split(","c)
            Dim aryGroupFields() As String = GlobalVariable1.gReGroupBy.Split(","c)
            For k As Integer = 0 To aryGroupFields.Count() - 1
                strCond = Nothing
                CntValue = DataGridView1.Rows(selRowNum).Cells(Trim(aryFieldNames.GetValue(k).ToString())).Value
                ' The condition form depends on the field type. Character fields compare
                ' LCASE(field) to the quoted value, dates use format(value,'mm/dd/yyyy'), and
                ' numbers go in unquoted. A DBNull cell gives IS NULL. A field of none of these
                ' types adds only " and ".
                If GlobalVariable1.IsCharacterField(aryGroupFields.GetValue(k).ToString()) Then
                    If IsDBNull(CntValue) Then
                        strCond = strCond & "LCASE(" & aryGroupFields.GetValue(k).ToString() & ") IS NULL"
                    Else
                        strCond = strCond & "LCASE(" & aryGroupFields.GetValue(k).ToString() & ")='" & EscapeSqlLiteral(CntValue) & "',"
                    End If
                ElseIf GlobalVariable1.isDateField(aryGroupFields.GetValue(k).ToString()) Then
                    If IsDBNull(CntValue) Then
                        strCond = strCond & aryGroupFields.GetValue(k).ToString() & " IS NULL"
                    Else
                        strCond = strCond & aryGroupFields.GetValue(k).ToString() & " = format('" & EscapeSqlLiteral(CntValue) & "','mm/dd/yyyy'),"
                    End If
                ElseIf GlobalVariable1.isNumericField(aryGroupFields.GetValue(k).ToString()) Then
                    If IsDBNull(CntValue) Then
                        strCond = strCond & aryGroupFields.GetValue(k).ToString() & " IS NULL"
                    Else
                        strCond = strCond & aryGroupFields.GetValue(k).ToString() & "=" & CntValue & ","
                    End If
                End If
                Try
                    strCond = strCond.TrimEnd(","c)
                    strCond &= " and "
                    GlobalVariable1.gDGVcurrentValueGroupBy &= strCond
                Catch ex As Exception
                End Try
            Next
            ' These lines remove the trailing " and " by trimming spaces, then d, n and a
            ' characters. For example, "Where [Amt]=5 and " becomes "Where [Amt]=5 ", which still
            ' ends in a space.
            GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy.TrimEnd(" "c)
            GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy.TrimEnd("d"c)
            GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy.TrimEnd("n"c)
            GlobalVariable1.gDGVcurrentValueGroupBy = GlobalVariable1.gDGVcurrentValueGroupBy.TrimEnd("a"c)
        End If
    End Sub

    Private Shared Function EscapeSqlLiteral(ByVal value As Object) As String
        ' Convert.ToString turns Nothing and DBNull into an empty string. Doubling each quote
        ' keeps O'Neil as one literal, 'O''Neil'.
        Return Convert.ToString(value).Replace("'", "''")
    End Function

End Class
