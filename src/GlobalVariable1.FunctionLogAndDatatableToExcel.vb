' Moves analysis results between DataTables, an Excel worksheet and an OLE DB database.
' TransposewithGrpBy turns a grouped table into one wide row, and DatatableToExcel writes a table
' onto a new worksheet named through ListOfSheetNames. Empty_Gridview_on_page_Load clears the
' shared template state and rebuilds the 34 columns of temp_Insert_Template_Datatable.
' Insert_Functionlog_To_Database reads that table by those column names, so the reset must run
' before rows are added. It then saves a header row, a trend-line row and one re-run row per table
' row, all linked through the shared Temp_ID.
Imports System.Data.OleDb

Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Builds a one-row table: each input row becomes a column named after its first field, and the
    ''' row holds each input row's third field in the same order. For example, rows ("Jan", a, 10)
    ''' and ("Feb", b, 20) give columns Jan and Feb with the single row 10, 20. First-field values
    ''' must be distinct, since a DataTable rejects two columns with the same name. Two string
    ''' columns named colnameGrpBy and grpCol are appended last.
    ''' </summary>
    Public Shared Function TransposewithGrpBy(ByVal tableGrpBy As DataTable, ByVal colnameGrpBy As String,
                                              ByVal grpCol As String) As DataTable
        Dim trnTable As New DataTable()

        ' Select() with no filter returns every row, so the column order follows the input row
        ' order.
        trnTable.Columns.AddRange((From dr In tableGrpBy.Select()
                                   Select New DataColumn(CType(dr.Item(0), String))).ToArray())
        ' The values come from index 2 by position, matching the column order built above.
        trnTable.Rows.Add((From dr In tableGrpBy.Select()
                           Select dr.Item(2)).ToArray())

        ' ToTable(True, ...) keeps only distinct values of the group-by column.
        Dim distinctGrp As DataTable = tableGrpBy.DefaultView.ToTable(True, colnameGrpBy)
        Dim distinctGrpCol As New DataColumn(colnameGrpBy, GetType(String))

        ' Each pass overwrites DefaultValue, so after the loop it holds the value from the last
        ' distinct row.
        For Each dr As DataRow In distinctGrp.Rows
            distinctGrpCol.DefaultValue = dr.Item(colnameGrpBy)
        Next
        ' Same distinct pass for grpCol; the loop below likewise leaves the last distinct value as
        ' the default.
        Dim dist As DataTable = tableGrpBy.DefaultView.ToTable(True, grpCol)

        Dim coltype As New DataColumn(grpCol, GetType(String))
        For Each dr1 As DataRow In dist.Rows
            coltype.DefaultValue = dr1.Item(grpCol)
        Next
        ' The data row already exists when these columns are added, so that row takes each new
        ' column's DefaultValue as its cell value.
        trnTable.Columns.Add(distinctGrpCol)
        trnTable.Columns.Add(coltype)
        Return trnTable
    End Function

    ''' <summary>
    ''' Inserts a new sheet after the active one and writes every row and column of dtTemp into it,
    ''' with no header row. The sheet name is looked up through ListOfSheetNames from GFName, and
    ''' the result is stored in the shared ResultsheetName.
    ''' </summary>
    Public Shared Sub DatatableToExcel(ByVal dtTemp As DataTable)

        ' Passing Type.Missing for Before and the active sheet for After places the new sheet
        ' right after it, and Excel makes the new sheet active, so later ActiveSheet calls write
        ' to it.
        Globals.ThisAddIn.Application.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveSheet)
        ResultsheetName = ""
        ' Two GFName values map to fixed keys; any other name is looked up as "TL_" plus the name.
        If GFName = "Data Percentile Analysis Default" Then
            ResultsheetName = ListOfSheetNames("TL_Percentiles")

        ElseIf GFName = "Percentile Analysis Default" Then
            ResultsheetName = ListOfSheetNames("TL_Percentile")


        Else
            ResultsheetName = ListOfSheetNames("TL_" & GFName)

        End If
        ' If the rename throws, the exception is swallowed and the sheet keeps Excel's default
        ' name while writing continues.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Name = ResultsheetName

        Catch ex As Exception

        End Try

        Dim dt As DataTable = dtTemp
        ' New Integer yields 0, so both counters start at zero.
        Dim colCnt As New Integer

        Dim rowCnt As New Integer
        For Each drr As DataRow In dt.Rows
            rowCnt = rowCnt + 1
            ' The column counter restarts on every row so each row begins at column 1 (A).
            colCnt = 0


            For Each col As DataColumn In dt.Columns
                colCnt = colCnt + 1

                ' Excel cells are 1-based; data row r goes to sheet row r + 1, leaving row 1
                ' empty. For 3 rows by 2 columns the values fill A2:B4.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowCnt + 1, colCnt) = drr(col.ColumnName)

            Next


        Next
        ' Deleting the empty row 1 shifts everything up, so the example above ends in A1:B3.
        Globals.ThisAddIn.Application.ActiveSheet.Rows(1).EntireRow().Delete()

        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
    End Sub

    ''' <summary>
    ''' Saves one analysis run to the database over a single connection. It inserts a
    ''' Template_Creation header, reads back its Temp_ID, inserts a Template_Creation_TrendLine
    ''' detail row, then adds one Template_ReRunMst row for each row of
    ''' temp_Insert_Template_Datatable. The steps must run in this order, because both later inserts
    ''' depend on Temp_ID.
    ''' </summary>
    Public Shared Sub Insert_Functionlog_To_Database(ByVal Prim_Orderby As String, ByVal Sec_OrderbY As String, ByVal TemplateType As String,
                                                     ByVal TemplateHead As String, ByVal Workbookpath As String,
                                                     ByVal Count As Integer, ByVal Variance As Integer, ByVal PeriodType As String,
                                                     ByVal SummaryField As String, ByVal ChartOption As String, ByVal ChartWorkSheetOption As String,
                                                     ByVal ChartWorkSheetPosition As String, ByVal TrendLineCount As Boolean, ByVal TrendLinesum As Boolean,
                                                     ByVal TrendLineavg As Boolean, ByVal TrendLinemin As Boolean, ByVal TrendLinemax As Boolean, ByVal TrendLinemvf As Boolean,
                                                     ByVal TrendLineSparkLineOption As String)

        Dim templateName As String = Nothing
        templateName = "TrenDLine_" & GFName
        Dim Sql_stmt As String
        Dim rr As OleDbDataReader

        ' Stamps name, type and heading onto every pending row first, because the re-run insert
        ' below reads these columns back.
        For i As Integer = 0 To temp_Insert_Template_Datatable.Rows.Count - 1
            temp_Insert_Template_Datatable.Rows(i).Item("Template Name") = templateName
            temp_Insert_Template_Datatable.Rows(i).Item("Template_Type") = TemplateType
            temp_Insert_Template_Datatable.Rows(i).Item("Template_Heading") = TemplateHead
        Next
        ' Only the date part is kept, and the header insert and the ID lookup format it the same
        ' invariant MM/dd/yyyy way, so the lookup's date test matches the row just written.
        Dim Tdate As DateTime = DateTime.Now.Date
        Using conmain As New OleDbConnection
            conmain.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"
            conmain.Open()
            Sql_stmt = Nothing
            ' OLE DB parameters are positional: the two "?" receive templateName and then the
            ' workbook path, in the order they are added. A Nothing path is stored as an empty
            ' string.
            Sql_stmt = "Insert Into [Template_Creation] ([Template_Name],[Template_Type],[Template_Heading],[Performed_Date],[File_Info],[Enterprise_Info],[Index_Sheet],[Test_Type],[Result_WorkBook_Path],[Result_WorkBook_Open_Status],[TrendLine_Status]) values (?,'By Menu','Analyse','" & Tdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "',0,0,0,1,?,1,1)"
            Using cmd As New OleDbCommand(Sql_stmt)
                Using da As New OleDbDataAdapter()
                    cmd.Connection = conmain
                    cmd.Parameters.AddWithValue("?", templateName)
                    cmd.Parameters.AddWithValue("?", If(Workbookpath, ""))
                    cmd.ExecuteNonQuery()
                End Using
            End Using
            ''***********getting Template Id
            Sql_stmt = Nothing
            ' Filters on the same name, type, heading, date and test type as the insert above; MAX
            ' picks the highest Temp_ID when the same template name was saved earlier that day.
            Sql_stmt = "Select max(Temp_ID) from [Template_Creation] where [Template_Name] = ? and [Template_Type] = 'By Menu' and [Template_Heading] = 'Analyse' and [Performed_Date] = cdate('" & Tdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "') and [Test_Type] = '1' "
            Dim cmd1 As New OleDbCommand(Sql_stmt)
            Try
                cmd1.Connection = conmain
                cmd1.Parameters.AddWithValue("?", templateName)
                rr = cmd1.ExecuteReader
                ' If no row matches, the loop body never runs and the shared Temp_ID keeps its
                ' previous value.
                While rr.Read
                    Temp_ID = rr.Item(0)
                End While
                rr.Close()
            Finally
                ' Runs even when the query throws, so the command is disposed on both paths.
                If cmd1 IsNot Nothing Then DirectCast(cmd1, IDisposable).Dispose()
            End Try
            Sql_stmt = Nothing
            ' Temp_ID, Count, Variance and the six Boolean flags are concatenated into the text;
            ' VB writes the Booleans as "True" or "False". The nine "?" are filled in the order of
            ' the AddWithValue calls below, with the last one taking the sparkline option.
            Sql_stmt = "Insert Into [Template_Creation_TrendLine] ([Temp_ID],[Count],[Variance],[PeriodType],[SummaryField],[DrawOption],[ChartWrkSheetOption],[ChartWrkSheetPosition],[PriMaryFldOrderby],[SecMaryFldOrderby],[Result_TabName],[TrendLine_Count],[TrendLine_Sum],[TrendLine_Average],[TrendLine_Min],[TrendLine_Max],[TrendLine_MVF],[TrendLine_SparklineOption]) values ('" & Temp_ID & "'," & Count & "," & Variance & " ,?,?,?,?,?,?,?,?," & TrendLineCount & "," & TrendLinesum & "," & TrendLineavg & "," & TrendLinemin & "," & TrendLinemax & "," & TrendLinemvf & ",?)"
            Using cmd2 As New OleDbCommand(Sql_stmt)
                Using da As New OleDbDataAdapter()
                    cmd2.Connection = conmain
                    cmd2.Parameters.AddWithValue("?", If(PeriodType, ""))
                    cmd2.Parameters.AddWithValue("?", If(SummaryField, ""))
                    cmd2.Parameters.AddWithValue("?", If(ChartOption, ""))
                    cmd2.Parameters.AddWithValue("?", If(ChartWorkSheetOption, ""))
                    cmd2.Parameters.AddWithValue("?", If(ChartWorkSheetPosition, ""))
                    cmd2.Parameters.AddWithValue("?", If(Prim_Orderby, ""))
                    cmd2.Parameters.AddWithValue("?", If(Sec_OrderbY, ""))
                    ' The shared result-tab name is saved here and cleared right after, so its
                    ' value is not carried into the next run.
                    cmd2.Parameters.AddWithValue("?", If(BG_TrendLine_ResultTabNAme, ""))
                    cmd2.Parameters.AddWithValue("?", If(TrendLineSparkLineOption, ""))
                    cmd2.ExecuteNonQuery()
                End Using
            End Using
            BG_TrendLine_ResultTabNAme = Nothing
            For i As Integer = 0 To temp_Insert_Template_Datatable.Rows.Count - 1
                Sql_stmt = Nothing

                ' Temp_ID is concatenated as the first value. The 34 "?" that follow must be bound
                ' in exactly the column order listed, since OLE DB ignores parameter names.
                Sql_stmt = "INSERT INTO [Template_ReRunMst] ([Temp_ID],[TemplateName],[FilePath],[TblNo]  ,[ReviewNo]  ,[TaskNo],[chkFunc],[typofFunc],[FirstFld],[SecFld],[MinVal],[MaxVal],[IncrVal],[PeriodType],[CondtoDisp],[Actualcond],[RngFrom],[RngTo],[ResultType],[TblName],[ActualTblName],[ActualFuncName],[GroupBy],[TaskDate],[intFld],[gTopSummaryChk],[gRESelFld_ToDis],[gLowerBound],[gUpperBound],[Template_FuncName],[Template_Type],[Template_Heading],[T_ID],[AID],[Test_ID]) VALUES    (" & Temp_ID & "," &
                           "?,?,?,?,?,?,?,?,?,?," &
                           "?,?,?,?,?,?,?,?,?,?," &
                           "?,?,?,?,?,?,?,?,?,?," &
                           "?,?,?,?)"


                Using cmd3 As New OleDbCommand(Sql_stmt)
                    Using da As New OleDbDataAdapter()
                        cmd3.Connection = conmain
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("Template Name").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("FilePath").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("TblNo").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("ReviewNo").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("TaskNo").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("chkFunc").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("typofFunc").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("FirstFld").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("SecFld").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("MinVal").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("MaxVal").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("IncrVal").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("PeriodType").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("CondtoDisp").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("Actualcond").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("RngFrom").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("RngTo").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("ResultType").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("TblName").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("ActualTblName").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("ActualFuncName").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("GroupBy").ToString())
                        ' TaskDate is the one DateTime column in the pending table, so it is
                        ' turned into text by concatenation instead of ToString like the others.
                        cmd3.Parameters.AddWithValue("?", CStr(temp_Insert_Template_Datatable.Rows(i).Item("TaskDate") & ""))
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("intFld").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("gTopSummaryChk").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("gRESelFld_ToDis").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("gLowerBound").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("gUpperBound").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("Template_FuncName").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("Template_Type").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("Template_Heading").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("T_ID").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("AID").ToString())
                        cmd3.Parameters.AddWithValue("?", temp_Insert_Template_Datatable.Rows(i).Item("Test_ID").ToString())
                        cmd3.ExecuteNonQuery()
                    End Using
                End Using
            Next

            conmain.Close()
        End Using


    End Sub

    ''' <summary>
    ''' Clears the shared IDs, the template variables and the sheet-name list, then rebuilds
    ''' temp_Insert_Template_Datatable with empty rows. Any exception while doing so is swallowed.
    ''' </summary>
    Public Shared Sub Empty_Gridview_on_page_Load()


        Try

            temp_sheetnames.Clear()


            T_ID = Nothing
            AID = Nothing
            Test_ID = Nothing
            Temp_ID = Nothing
            Empty_Template_Variables()
            temp_Insert_Template_Datatable.Rows.Clear()
            ' Columns are dropped and re-added, so the table always has exactly the schema below
            ' after a successful call.
            temp_Insert_Template_Datatable.Columns.Clear()
            ' In VB, New DataColumn(33) declares indices 0 through 33, which is 34 columns, one
            ' for each parameter that Insert_Functionlog_To_Database binds per row. Only TaskDate
            ' is typed as DateTime; every other column is a string.
            temp_Insert_Template_Datatable.Columns.AddRange(New DataColumn(33) {New DataColumn("Template Name", GetType(String)),
                                                         New DataColumn("FilePath", GetType(String)),
                                                         New DataColumn("ActualTblName", GetType(String)), New DataColumn("Template_FuncName", GetType(String)),
                                                         New DataColumn("ResultType", GetType(String)),
                                                         New DataColumn("TaskDate", GetType(DateTime)),
                                                             New DataColumn("TblNo", GetType(String)),
                                                         New DataColumn("ReviewNo", GetType(String)),
                                                         New DataColumn("TaskNo", GetType(String)),
                                                         New DataColumn("chkFunc", GetType(String)),
                                                         New DataColumn("typofFunc", GetType(String)),
                                                         New DataColumn("FirstFld", GetType(String)),
                                                         New DataColumn("SecFld", GetType(String)),
                                                         New DataColumn("MinVal", GetType(String)),
                                                         New DataColumn("MaxVal", GetType(String)),
                                                         New DataColumn("IncrVal", GetType(String)),
                                                         New DataColumn("PeriodType", GetType(String)),
                                                         New DataColumn("CondtoDisp", GetType(String)),
                                                         New DataColumn("Actualcond", GetType(String)),
                                                         New DataColumn("RngFrom", GetType(String)),
                                                         New DataColumn("RngTo", GetType(String)),
                                                         New DataColumn("TblName", GetType(String)),
                                                         New DataColumn("ActualFuncName", GetType(String)),
                                                         New DataColumn("GroupBy", GetType(String)),
                                                         New DataColumn("intFld", GetType(String)),
                                                         New DataColumn("gTopSummaryChk", GetType(String)),
                                                         New DataColumn("gRESelFld_ToDis", GetType(String)),
                                                         New DataColumn("gLowerBound", GetType(String)),
                                                         New DataColumn("gUpperBound", GetType(String)),
                                                         New DataColumn("Template_Type", GetType(String)),
                                                         New DataColumn("Template_Heading", GetType(String)),
                                                         New DataColumn("T_ID", GetType(String)),
                                                         New DataColumn("AID", GetType(String)),
                                                         New DataColumn("Test_ID", GetType(String))})
        Catch ex As Exception

        End Try
    End Sub

End Class
