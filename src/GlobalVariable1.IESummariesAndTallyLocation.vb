' Builds ACE SQL text from shared state for the summary, month-wise and column-comparison reports,
' and keeps the Tally and data locations in Prisarex.mdb. Each query builder reads shared fields
' such as tabname, gReActualcond and the chosen field names, returns SQL as a string and sets
' DrilFileName to tabname. Of these builders, only IE_Summary opens a connection, to fetch totals
' that it pastes into its query as literal numbers. Insert_Into_Table_for_TrendLine accumulates
' tables in SamplingDataAdapter across calls.
Imports System.Data.OleDb
Partial Public Class GlobalVariable1

    '-----IE And MEB global variable declaration----'


    Public Shared Function IE_Summary() As String
        ' Stays Nothing when anything before the final assembly throws, because every error is
        ' swallowed and Nothing is returned.
        Dim Str_query As String = Nothing
        Try
            Dim getConnection As New OleDbConnection
            ' Demo mode reads the Access database at a fixed path. Otherwise the workbook at the
            ' path in s is read as an Excel source whose first row holds the headers.
            If gREeCAATDemo = True Then
                getConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=" + ";")
            Else
                getConnection = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            End If
            getConnection.Open()

            Dim setcommand As OleDbCommand
            Dim mstrSQL As String
            Dim setDataReader As OleDbDataReader
            Dim Fld_str As String = ""
            Dim dSum As ArrayList = New ArrayList
            Dim qs As String = ""
            Dim qg As String = ""

            Try
                ' Built as "sum([X])," and trimmed to "sum([X])", where X is DB_SecondFld.
                qs = qs + "sum([" + DB_SecondFld + "]),"
                qg = qg + "," + DB_SecondFld + ""
                qs = qs.TrimEnd(",")
                qg = qg.TrimEnd(",")
                mstrSQL = "Select " + AddSQLQuotes(qs) + " from [" & tabname & "] " & gReActualcond & ""
                setcommand = New OleDbCommand(mstrSQL, getConnection)
                setDataReader = setcommand.ExecuteReader()
                setDataReader.Read().ToString()
                Dim i As Integer
                Dim paySum As Long
                ' Reader ordinals are zero-based, hence i - 1. This query has one column, so
                ' dSum(0) holds the grand total of DB_SecondFld.
                For i = 1 To setDataReader.FieldCount
                    ' The string is converted to Long on assignment, so fractions are rounded. An
                    ' empty result gives a null sum whose empty string fails to convert, which
                    ' jumps to the outer Catch and leaves Fld_str empty.
                    paySum = setDataReader(i - 1).ToString()
                    ' A zero total is stored as 1 so the percentage expression below never divides
                    ' by zero.
                    dSum.Add(IIf(paySum = 0, 1, paySum))
                Next
                setDataReader.Close()

                Try 'for percentage of total summation
                    ' The total is pasted in as a literal. For example, with a total of 4000, a
                    ' group summing to 500 gets 500*100.00000/4000 = 12.5 in PercentageOfX.
                    Fld_str = Fld_str + "sum([" + DB_SecondFld + "]) as [SumOf" + DB_SecondFld + "] ,sum([" + DB_SecondFld + "])*100.00000/" & dSum(0) & " as [PercentageOf" & DB_SecondFld & "],"
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try
                Fld_str = Fld_str.TrimEnd(",")
            Catch ex As Exception

            End Try


            ' Counts the rows passing gReActualcond. This becomes the denominator for each group's
            ' share of rows.
            Dim cntstr As String = "select COUNT(*) FROM [" & tabname & "] " & gReActualcond & "" + ""
            Dim cntcommand As New OleDbCommand(cntstr, getConnection)
            Dim sr As OleDbDataReader = cntcommand.ExecuteReader
            sr.Read()
            Dim sun As Long = sr(0)
            sr.Close()
            getConnection.Close()
            ' Builds the alias stem from the first field. For example, "[Party Name]" becomes
            ' "PartyName", giving ClassifyOn_PartyName and CountOfPartyName.
            Dim fname As String = DB_FirstFld
            fname = fname.TrimStart("[")
            fname = fname.TrimEnd("]")
            fname = fname.TrimStart("'")
            fname = fname.Replace(" ", "")
            ' An empty Fld_str means the totals step failed, so only the count and row-percentage
            ' columns are produced.
            If Fld_str = "" Then
                ' isnull() yields True or False rather than null, so COUNT counts every row of the
                ' group, including rows where the field is empty. Appending ".00000" to the count
                ' forces decimal division, so 30 rows out of 120 give 25.
                Str_query = "select  " & DB_FirstFld & " as ClassifyOn_" & fname & ",COUNT(isnull(" & DB_FirstFld & ")) as CountOf" & fname & ",COUNT(isnull(" & DB_FirstFld & "))*100.00000/" & sun & ".00000    as PercentageOf" & fname & " FROM [" & tabname & "] " & gReActualcond & " group by " & DB_FirstFld & " order by " & DB_FirstFld & " Asc" & ""
            Else
                Str_query = "select  " & DB_FirstFld & " as ClassifyOn_" & fname & ",COUNT(isnull(" & DB_FirstFld & ")) as CountOf" & fname & ",COUNT(isnull(" & DB_FirstFld & "))*100.00000/" & sun & ".00000    as PercentageOf" & fname & "," & Fld_str & " FROM [" & tabname & "] " & gReActualcond & " group by " & DB_FirstFld & " order by " & DB_FirstFld & " Asc" & ""
            End If
        Catch ex As Exception
        End Try
        DrilFileName = tabname
        Return Str_query
    End Function

    Public Shared Function Mon_IEB_Summary() As String
        Dim str_query As String = Nothing
        ' VB string comparison treats Nothing and "" as equal, so this check and the ElseIf below
        ' are false for both.
        If gReGroupBy <> Nothing Then
            ' For example, "A,B," becomes "A,B".
            gReGroupBy = gReGroupBy.TrimEnd(",")
        End If


        Try
            ' This placeholder means no group-by field was chosen, so rows are grouped by month
            ' alone.
            If gReGroupBy = "[Please select group by field]" Then
                ' The inner query turns each date into a whole-month count from date 0, so every
                ' day of one month shares one offset. Grouping and ordering by that number sorts
                ' chronologically, and the outer query maps it back to a month abbreviation and
                ' year. For example, a March 2020 date gets offset 1443, shown as Mar and 2020. A
                ' null date gives an empty month and year.
                str_query = "SELECT iif(x.MonthOffset is null,"""",(format(dateadd('m', x.MonthOffset,0),'mmm'))) as [Month] ,  iif(x.MonthOffset is null,"""",(datepart('yyyy',dateadd('m', x.MonthOffset,0)))) as [Year], " & gRePeriodType & "" & " FROM (SELECT datediff('m',0, " & gReFirstFld & ") as MonthOffset, " & gReSecFld & "" & "" & "FROM [" & tabname & "] " & gReActualcond & ") x GROUP BY MonthOffset ORDER BY MonthOffset" & ""
            ElseIf gReGroupBy <> Nothing Then
                ' gReGroupBy is carried through the inner query and added to GROUP BY, while
                ' gReGroupByQry supplies the outer select columns. If gReGroupBy is empty, neither
                ' branch runs and Nothing is returned.
                str_query = "SELECT iif(x.MonthOffset is null,"""",(format(dateadd('m', x.MonthOffset,0),'mmm'))) as [Month] ,  iif(x.MonthOffset is null,"""",(datepart('yyyy',dateadd('m', x.MonthOffset,0)))) as [Year], " & gRePeriodType & "," & gReGroupByQry & " FROM (SELECT datediff('m',0, " & gReFirstFld & ") as MonthOffset, " & gReSecFld & "," & gReGroupBy & "" & "  FROM [" & tabname & "] " & gReActualcond & ") x GROUP BY MonthOffset," & gReGroupBy & " ORDER BY MonthOffset " & ""
            End If


        Catch ex As Exception
        End Try
        DrilFileName = tabname
        Return str_query
    End Function
    Public Shared Function CompareColumn() As String
        Dim ComparColumnQuery As String = Nothing
        Dim s_Seleted_fields As String = Nothing
        If gReGroupBy <> Nothing Then
            gReGroupBy = gReGroupBy.TrimEnd(",")
        End If
        ' Wraps each selected field in brackets, so a and b become "[a],[b]" after the trim. At
        ' least one entry is expected, since the trim runs on the joined string.
        For i = 0 To gRESelFld_ToDis.Count - 1
            s_Seleted_fields = s_Seleted_fields & "[" & gRESelFld_ToDis(i).ToString & "],"
        Next
        s_Seleted_fields = s_Seleted_fields.TrimEnd(",")

        ' An unmatched gReIncrVal leaves the query Nothing.
        Select Case gReIncrVal
            ' Under SQL null rules, = and <> are never true when either field is null. Such rows
            ' appear only in the Only_In cases, and rows where both fields are null appear in
            ' none.
            Case "Avl_In_Both"
                ' When set, ClassifyDiff is appended verbatim as one more select expression.
                If ClassifyDiff = Nothing Then
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & " FROM " & tabname & " WHERE " & gReFirstFld & " = " & gReSecFld & "" & ""
                    Else
                        ' The group-by list is gReGroupBy followed by every selected field, which
                        ' keeps each selected column legal in the select list.
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & " FROM " & tabname & " WHERE " & gReFirstFld & " = " & gReSecFld & " Group By " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                Else
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & " FROM " & tabname & " WHERE " & gReFirstFld & " = " & gReSecFld & "" & ""
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & " FROM " & tabname & " WHERE " & gReFirstFld & " = " & gReSecFld & " Group By " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                End If

            Case "Avl_In_Unique"
                If ClassifyDiff = Nothing Then
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & " FROM " & tabname & " WHERE " & gReFirstFld & " <> " & gReSecFld & "" & ""
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & " FROM " & tabname & " WHERE " & gReFirstFld & " <> " & gReSecFld & " Group By " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                Else
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & " FROM " & tabname & " WHERE " & gReFirstFld & " <> " & gReSecFld & "" & ""
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & " FROM " & tabname & " WHERE " & gReFirstFld & " <> " & gReSecFld & " Group By " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                End If

            Case "Only_In_Primary"
                If ClassifyDiff = Nothing Then
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & " FROM " & tabname & " WHERE " & gReFirstFld & " IS NOT NULL AND " & gReSecFld & " IS NULL"
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & " FROM " & tabname & " WHERE " & gReFirstFld & " IS NOT NULL AND " & gReSecFld & " IS NULL" & " GROUP BY " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                Else
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & " FROM " & tabname & " WHERE " & gReFirstFld & " IS NOT NULL AND " & gReSecFld & " IS NULL"
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & " FROM " & tabname & " WHERE " & gReFirstFld & " IS NOT NULL AND " & gReSecFld & " IS NULL" & " GROUP BY " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                End If

            Case "Only_In_Secondary"
                If ClassifyDiff = Nothing Then
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & " FROM " & tabname & " WHERE " & gReSecFld & " IS NOT NULL AND " & gReFirstFld & " IS NULL"
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & " FROM " & tabname & " WHERE " & gReSecFld & " IS NOT NULL AND " & gReFirstFld & " IS NULL" & " GROUP BY " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                Else
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & " FROM " & tabname & " WHERE " & gReSecFld & " IS NOT NULL AND " & gReFirstFld & " IS NULL"
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & " FROM " & tabname & " WHERE " & gReSecFld & " IS NOT NULL AND " & gReFirstFld & " IS NULL" & " GROUP BY " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                End If
            ' Stacks the four cases with UNION ALL and labels each part in a Remarks column, with
            ' the differing-values part labelled 'Unique_In_Both'. Every part keeps the same
            ' column list so the union lines up.
            Case "Consolidate"
                If ClassifyDiff = Nothing Then
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & ",'Avl_In_Both' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " = " & gReSecFld & " Union All SELECT " & s_Seleted_fields & ",'Unique_In_Both' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " <> " & gReSecFld & " Union All SELECT " & s_Seleted_fields & ",'Only_In_Primary' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " IS NOT NULL AND " & gReSecFld & " IS NULL" & " Union All SELECT " & s_Seleted_fields & ",'Only_In_Secondary' As Remarks" & " FROM " & tabname & " WHERE " & gReSecFld & " IS NOT NULL AND " & gReFirstFld & " IS NULL"
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & ",'Avl_In_Both' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " = " & gReSecFld & " Group By " & gReGroupBy & "," & s_Seleted_fields & " Union All SELECT " & s_Seleted_fields & ",'Unique_In_Both' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " <> " & gReSecFld & " Group By " & gReGroupBy & "," & s_Seleted_fields & " Union All SELECT " & s_Seleted_fields & ",'Only_In_Primary' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " IS NOT NULL AND " & gReSecFld & " IS NULL" & " Group By " & gReGroupBy & "," & s_Seleted_fields & " Union All SELECT " & s_Seleted_fields & ",'Only_In_Secondary' As Remarks" & " FROM " & tabname & " WHERE " & gReSecFld & " IS NOT NULL AND " & gReFirstFld & " IS NULL" & " Group By " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                Else
                    If gReGroupBy = Nothing Then
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & ",'Avl_In_Both' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " = " & gReSecFld & " Union All SELECT " & s_Seleted_fields & "," & ClassifyDiff & ",'Unique_In_Both' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " <> " & gReSecFld & " Union All SELECT " & s_Seleted_fields & "," & ClassifyDiff & ",'Only_In_Primary' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " IS NOT NULL AND " & gReSecFld & " IS NULL" & " Union All SELECT " & s_Seleted_fields & "," & ClassifyDiff & ",'Only_In_Secondary' As Remarks" & " FROM " & tabname & " WHERE " & gReSecFld & " IS NOT NULL AND " & gReFirstFld & " IS NULL"
                    Else
                        ComparColumnQuery = "SELECT " & s_Seleted_fields & "," & ClassifyDiff & ",'Avl_In_Both' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " = " & gReSecFld & " Group By " & gReGroupBy & "," & s_Seleted_fields & " Union All SELECT " & s_Seleted_fields & "," & ClassifyDiff & ",'Unique_In_Both' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " <> " & gReSecFld & " Group By " & gReGroupBy & "," & s_Seleted_fields & " Union All SELECT " & s_Seleted_fields & "," & ClassifyDiff & ",'Only_In_Primary' As Remarks" & " FROM " & tabname & " WHERE " & gReFirstFld & " IS NOT NULL AND " & gReSecFld & " IS NULL" & " Group By " & gReGroupBy & "," & s_Seleted_fields & " Union All SELECT " & s_Seleted_fields & "," & ClassifyDiff & ",'Only_In_Secondary' As Remarks" & " FROM " & tabname & " WHERE " & gReSecFld & " IS NOT NULL AND " & gReFirstFld & " IS NULL" & " Group By " & gReGroupBy & "," & s_Seleted_fields & ""
                    End If
                End If

        End Select
        DrilFileName = tabname
        ' LV_LoadGlobalVariables reads GFName, and this name is not on its list of functions that
        ' leave the sheet untouched.
        GFName = "CompareColumns"
        Return ComparColumnQuery
    End Function
    ''Saving tally and fin loc
    Public Shared Sub SaveTallyLocation(ByVal Tallypath As String, ByVal Datapath As String)
        Try
            Dim Tloc As String = Nothing
            Tloc = Tallypath
            Dim Finloc As String = Nothing
            Finloc = Datapath
            Dim con1 As New OleDbConnection
            Dim cmd1 As New OleDbCommand
            ' Opens Prisarex.mdb under pfFolderPath, not the fixed path that IE_Summary uses in
            ' demo mode.
            con1 = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + pfFolderPath + "\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=" & ";")
            con1.Open()
            Dim SQl1 As String = Nothing
            Dim SQL2 As String = Nothing
            ' Clearing first keeps only the latest pair. If the insert then fails, the error is
            ' swallowed and the table is left empty.
            SQl1 = "Delete from [Tallylocations]"
            cmd1 = New OleDbCommand(SQl1, con1)
            cmd1.ExecuteNonQuery()
            ' OLE DB binds ? placeholders by position, so the parameters must be added in column
            ' order. Their names play no part in matching.
            SQL2 = "Insert into [Tallylocations]([TallyLoc],[DataLoc]) values (?,?)"
            cmd1 = New OleDbCommand(SQL2, con1)
            cmd1.Parameters.AddWithValue("@TallyLoc", If(Tloc, ""))
            cmd1.Parameters.AddWithValue("@DataLoc", If(Finloc, ""))
            cmd1.ExecuteNonQuery()
            con1.Close()
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Sub Insert_Into_Table_for_TrendLine(ByVal DataDs As DataSet)
        Try
            ' The first call keeps a reference to the passed table itself, so later merges also
            ' change that DataSet's first table. Merge matches rows by primary key when one is
            ' defined and appends them otherwise. A DataSet with no tables makes Tables(0) throw,
            ' which is swallowed and leaves the field unchanged.
            If IsNothing(SamplingDataAdapter) Then
                SamplingDataAdapter = DataDs.Tables(0)
            Else
                SamplingDataAdapter.Merge(DataDs.Tables(0))
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
