' Drills down from each summary row in a grid to the detail rows behind it and gathers trend
' statistics for each row. For every grid row, AddGroupByClauseForDrillDown first turns that row's
' group-by cells into extra conditions. Extract_Result_from_CDs then builds a query on tabname
' that matches the row's first-column value, fills Ds1, and computes count, sum, average, min and
' max of gReSecFld. Rows that pass an optional variance threshold are appended to the Ary_ lists
' and passed to Insert_Into_Table_for_TrendLine. The two methods share the form-level fields
' gDGVcurrentValueGroupBy and CntValue, so the clause builder must run before each row's query is
' built.
Imports System.Data.OleDb
Imports WINCER_GRD
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Math
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Data.Odbc
Imports System.Diagnostics.Eventing.Reader
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports System.Net.Http

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form


#Region "Global Variable Declaration"


    ''' <summary>
    ''' Holds the last group-by cell value that AddGroupByClauseForDrillDown read for the current
    ''' row. With several group-by fields it keeps only the last one, and that value is what goes
    ''' into Ary_Cond1.
    ''' </summary>
    Private CntValue As Object


#End Region


#Region "Extract Result of Continuous Auditing"



    ''' <summary>
    ''' Returns a DataSet holding the SamplingDataAdapter table, which is replaced with a new empty
    ''' table before the row loop. If anything throws before that table is added, the DataSet comes
    ''' back with no tables.
    ''' </summary>
    Private Function Extract_Result_from_CDs(DataGridView1 As DataGridView) As DataSet


        Dim ds_CA_Result As New DataSet

        Try


            'code for display result to select column 
            Dim gd_Str_all_select_Fields As String = Nothing
            Dim tempcnt As Integer

            ' Builds a bracketed, comma-separated column list, e.g. Name and Amount become
            ' "[Name],[Amount],", and the trailing comma is trimmed below.
            Try


                'If Auto trend line btn is operated then display all the columns according to gCFOrderFields
                If gRESelFld_ToDis.Count = 0 Then

                    ' When every field has an ordering entry, the ordered list decides column
                    ' order; otherwise all fields are listed as stored.
                    If gCFAllFields.Count = gCFOrderFields.Count Then
                        For tempcnt = 0 To gCFOrderFields.Count - 1

                            gd_Str_all_select_Fields &= "[" & gCFOrderFields.Item(tempcnt) & "],"

                        Next
                    Else

                        For tempcnt = 0 To gCFAllFields.Count - 1

                            gd_Str_all_select_Fields &= "[" & gCFAllFields.Item(tempcnt) & "],"

                        Next

                    End If

                Else
                    'If condition to be changed then disply all the selected field in some select condition
                    For tempcnt = 0 To gRESelFld_ToDis.Count - 1

                        If gCFDate.Contains(gRESelFld_ToDis(tempcnt).ToString()) Then
                            gd_Str_all_select_Fields &= "[" & gRESelFld_ToDis(tempcnt).ToString() & "]" & ","
                        Else

                            gd_Str_all_select_Fields &= "[" & gRESelFld_ToDis(tempcnt).ToString() & "]" & ","
                        End If


                    Next


                End If




                ' If no field was added the string is still Nothing, so TrimEnd throws and the
                ' Catch leaves the list as Nothing.
                gd_Str_all_select_Fields = gd_Str_all_select_Fields.TrimEnd(",")


            Catch ex As Exception

            End Try

            ''code for display result to select column 

            SamplingDataAdapter = New DataTable
            'Summary result group by logic

            For RowCount = 0 To DataGridView1.Rows.Count - 1

                ' CelValue is trimmed and used to build the filter, while CelValue1 keeps the
                ' untrimmed cell for Ary_Cond.
                CelValue = DataGridView1.Rows(RowCount).Cells(0).Value

                Dim CelValue1 As Object = DataGridView1.Rows(RowCount).Cells(0).Value

                Dim gstr_Continuous_Result_Where As String = Nothing

                ' Must run first for each row: it rebuilds gDGVcurrentValueGroupBy and sets
                ' CntValue from this row's group-by cells.
                AddGroupByClauseForDrillDown(RowCount, DataGridView1)

                ' Lowercasing the whole clause also lowercases the quoted values, which lets them
                ' match the LCASE(field) comparisons on character fields.
                gDGVcurrentValueGroupBy = LCase(gDGVcurrentValueGroupBy) '07-07-2020

                ' The clause starts with "where ", but the main query already has its WHERE, so
                ' the clause is joined with and instead: "where lcase([dept])='hr'" becomes " and
                ' lcase([dept])='hr'".
                If gDGVcurrentValueGroupBy <> Nothing AndAlso gDGVcurrentValueGroupBy.StartsWith("where ") Then gDGVcurrentValueGroupBy = " and " & gDGVcurrentValueGroupBy.Substring(6) '07-07-2020

                Try

                    ' Late-bound Trim works only on strings. For numbers, dates or DBNull it
                    ' throws, and the value is kept as it is.
                    CelValue = CelValue.trim

                Catch ex As Exception

                End Try

                Try


                    ' An Object compared to Nothing is equal when it holds an empty string, so a
                    ' cell of spaces, trimmed to "", is matched with Is Null.
                    If IsDBNull(CelValue) OrElse CelValue = Nothing Then
                        gstr_Continuous_Result_Where = "Select  " & gd_Str_all_select_Fields & " from [" & tabname & "] WHERE " & gReFirstFld & " Is Null " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy

                    Else
                        If IsDate(CelValue) Then


                            ' Both sides are formatted as day/month/year text, so the match
                            ' ignores any time part of the stored date.
                            gstr_Continuous_Result_Where = "Select  " & gd_Str_all_select_Fields & " from [" & tabname & "] WHERE " & " format(" & gReFirstFld & ",""dd/mm/yyyy"")= Format('" & CelValue & "'," & """dd/mm/yyyy""" & ")" & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy


                        ElseIf IsNumeric(CelValue) Then
                            gstr_Continuous_Result_Where = "Select  " & gd_Str_all_select_Fields & " from [" & tabname & "] WHERE " & gReFirstFld & " = " & CStr(CelValue) & " " & Replace(gReActualcond, "WHERE", " and ") & " " & gDGVcurrentValueGroupBy
                        Else

                            ' Single quotes are doubled so a value like O'Neil stays inside the
                            ' literal. Replace is case-sensitive here, so only an uppercase WHERE
                            ' in gReActualcond is turned into and.
                            gstr_Continuous_Result_Where = "Select  " & gd_Str_all_select_Fields & " from [" & tabname & "] WHERE " & gReFirstFld & " = '" + Replace(CStr(CelValue), "'", "''") + "' " + Replace(gReActualcond, "WHERE", " and ") + " " & gDGVcurrentValueGroupBy

                        End If


                    End If


                    Ds1 = FillDataset(gstr_Continuous_Result_Where, CommandType.Text, Nothing)

                Catch ex As Exception
                    ' A row whose query fails is skipped entirely, and nothing is added to the
                    ' lists or the trend table.
                    Continue For
                End Try

                Try

                    Dim DB_CN_Count As String = Nothing
                    Dim DB_CN_Sum As String = Nothing
                    Dim DB_CN_Average As String = Nothing
                    Dim DB_CN_Min As String = Nothing
                    Dim DB_CN_Max As String = Nothing


                    ' Each aggregate has its own Try, so one that fails, such as Sum on a text
                    ' column, stays Nothing while the others are still computed. Brackets are
                    ' stripped inside the aggregate but kept in the filter.
                    Try

                        DB_CN_Count = Ds1.Tables(0).Compute("Count(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")


                    Catch ex As Exception
                    End Try
                    Try

                        DB_CN_Sum = Ds1.Tables(0).Compute("Sum(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")

                    Catch ex As Exception
                    End Try
                    Try

                        DB_CN_Average = Ds1.Tables(0).Compute("Avg(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")

                    Catch ex As Exception
                    End Try

                    Try

                        DB_CN_Max = Ds1.Tables(0).Compute("Max(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")

                    Catch ex As Exception
                    End Try

                    Try

                        DB_CN_Min = Ds1.Tables(0).Compute("Min(" & gReSecFld.Replace("[", "").Replace("]", "") & ")", gReSecFld & " IS NOT NULL")

                    Catch ex As Exception
                    End Try

                    Dim Variance As String = Nothing

                    Try
                        ' Spread of max over min in percent: max 150 and min 100 give (150 - 100)
                        ' * 100 / 100 = 50. Any failure leaves Variance as Nothing.
                        Variance = ((DB_CN_Max - DB_CN_Min) * 100 / DB_CN_Min)

                    Catch ex As Exception

                    End Try

                    Try


                        If DB_Trendline12 = "Variance" Then
                            ' DB_Trendline13 is the threshold, and "0" keeps every row; a
                            ' threshold of 20 keeps a variance of 50 and drops one of 10. Or
                            ' evaluates both sides, so if CDbl(Variance) throws, the row is
                            ' dropped even with threshold "0".
                            If CDbl(Variance) > CDbl(DB_Trendline13) Or DB_Trendline13 = "0" Then
                                Try
                                    ' The seven lists are appended in the same order, so one index
                                    ' refers to the same grid row in each list.
                                    Ary_Cond.Add(CelValue1)
                                    Ary_Cond1.Add(CntValue)
                                    Ary_Count.Add(DB_CN_Count)
                                    Ary_Sum.Add(DB_CN_Sum)
                                    Ary_Avg.Add(DB_CN_Average)
                                    Ary_Min.Add(DB_CN_Min)
                                    Ary_Max.Add(DB_CN_Max)
                                Catch ex As Exception

                                End Try
                                Insert_Into_Table_for_TrendLine(Ds1)
                            End If
                        Else
                            ' Outside Variance mode, every row whose query succeeded is recorded.
                            Try
                                Ary_Cond.Add(CelValue1)
                                Ary_Cond1.Add(CntValue)
                                Ary_Count.Add(DB_CN_Count)
                                Ary_Sum.Add(DB_CN_Sum)
                                Ary_Avg.Add(DB_CN_Average)
                                Ary_Min.Add(DB_CN_Min)
                                Ary_Max.Add(DB_CN_Max)
                            Catch ex As Exception

                            End Try
                            Insert_Into_Table_for_TrendLine(Ds1)
                        End If

                    Catch ex As Exception

                    End Try

                Catch ex As Exception

                End Try

            Next

            'Summary result group by logic
            ds_CA_Result.Tables.Add(SamplingDataAdapter)
        Catch ex As Exception

        End Try

        Return ds_CA_Result

    End Function
    ''' <summary>
    ''' Builds the drill-down conditions for one grid row from the comma-separated gReGroupBy fields
    ''' and writes "Where cond1 and cond2 ..." into gDGVcurrentValueGroupBy. When there is no
    ''' group-by, the field is left as Nothing.
    ''' </summary>
    Private Sub AddGroupByClauseForDrillDown(selRowNum As Integer, DataGridView1 As DataGridView)


        gDGVcurrentValueGroupBy = Nothing

        Try
            gReGroupBy = gReGroupBy.TrimEnd(",")

        Catch ex As Exception

        End Try

        ' An empty gReGroupBy also equals Nothing in VB, so no clause is built for it.
        If gReGroupBy <> Nothing Then


            gDGVcurrentValueGroupBy = "Where "


            Dim gReGroupByfield As String
            Dim gReGroupBtSplit() As String
            Dim mystring1 As String
            Dim mystring2 As String
            Dim booString As String
            Dim tempcnt5 As Integer

            ' The bracket-free names index the grid's columns, while the bracketed names from the
            ' second split go into the SQL.
            mystring1 = gReGroupBy.ToString.Replace("[", "")


            mystring1 = mystring1.Replace("]", "")


            gReGroupByfield = mystring1

            'Split string based on comma in word
            gReGroupBtSplit = gReGroupByfield.Split(",")

            mystring2 = gReGroupBy

            Dim gReGroupByfieldNoBracket() As String

            gReGroupByfieldNoBracket = mystring2.Split(",")

            ' Each field's value comes from this row's grid cell of the same name, and the field's
            ' type decides how it is compared.
            For tempcnt5 = 0 To gReGroupByfieldNoBracket.Count - 1
                'Declaring variable

                booString = Nothing

                'reading values of control variable
                CntValue = DataGridView1.Rows(selRowNum).Cells(Trim(gReGroupBtSplit.GetValue(tempcnt5).ToString())).Value

                'Preparing condition for retrieval
                If IsCharacterField(gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString()) Then
                    If IsDBNull(CntValue) Then

                        booString += "LCASE(" + gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString() + ") IS NULL"

                    Else

                        ' Character fields are compared lowercased, e.g. [Dept] holding O'Neil
                        ' gives LCASE([Dept])='O''Neil'.
                        booString += "LCASE(" + gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString() + ")='" & Replace(CStr(CntValue), "'", "''") & "',"

                    End If

                ElseIf isDateField(gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString()) Then

                    If IsDBNull(CntValue) Then

                        booString += gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString() + " IS NULL"

                    Else

                        ' Date values are compared after the cell text is formatted as
                        ' month/day/year.
                        booString += gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString() + " = format('" & Replace(CStr(CntValue), "'", "''") & "'," & "'mm/dd/yyyy')" & ","


                    End If

                ElseIf isNumericField(gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString()) Then

                    If IsDBNull(CntValue) Then

                        booString += gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString() + " IS NULL"

                    Else

                        ' If a numeric field's cell text is not numeric, the value is quoted
                        ' instead of inserted bare.
                        If IsNumeric(CntValue) Then
                            booString += gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString() + "=" & CntValue & ","
                        Else
                            booString += gReGroupByfieldNoBracket.GetValue(tempcnt5).ToString() + "='" & Replace(CStr(CntValue), "'", "''") & "',"
                        End If


                    End If

                End If

                ' A field of none of the three types leaves booString as Nothing; TrimEnd then
                ' throws, and that field adds no condition.
                Try

                    ' Each condition's trailing comma is dropped and " and " is appended, so the
                    ' last condition leaves a dangling " and ".
                    booString = booString.TrimEnd(",")

                    booString += " and "

                    gDGVcurrentValueGroupBy += booString

                Catch ex As Exception

                End Try

            Next
            ' These four trims strip that final " and ": "Where [A]=5 and " loses the space, then
            ' d, n and a, which leaves "Where [A]=5" followed by one space.
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd(" ")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("d")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("n")
            gDGVcurrentValueGroupBy = gDGVcurrentValueGroupBy.TrimEnd("a")
        End If
    End Sub



#End Region



End Class
