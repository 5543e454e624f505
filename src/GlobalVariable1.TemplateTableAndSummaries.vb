' Records template runs in the local Access database and builds SQL summary queries from shared
' fields. Insert_Into_TC_Template_Table writes one header row, reads back the newest Temp_ID for
' today, then writes one task row per entry of TCT_Insert_Template_Datatable, tagged with that ID
' and with the company numbers that GetCompanyNumber reads from Tally over ODBC. DB_Summary,
' IEB_Summary and InOut_Flow open either the Access database or the workbook at s, read totals,
' and return a grouped SELECT string with counts, sums and percentages. Monthly_Report1 builds a
' month-grouping query without opening a connection. Each builder reads shared fields such as
' tabname, gReActualcond and DB_FirstFld, which must be set before the call, and sets DrilFileName
' to tabname.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.Common
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Xml.XPath
Imports System.Web
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Xml.Serialization
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Management
Imports System.Net.Mail
Imports Mixpanel
Imports System.Text.RegularExpressions
Imports System.Globalization
Partial Public Class GlobalVariable1
#Region "Global Variable"
#End Region
#Region "eCAAT"
    ''' <summary>
    ''' A failure in GetCompanyNumber is swallowed, so the inserts still run. TCAAT_CompanyNumber is
    ''' then Nothing and is stored as "". Any later failure shows the exception text and stops. Rows
    ''' already inserted stay, because no transaction is used.
    ''' </summary>
    Public Shared Sub Insert_Into_TC_Template_Table(TemplateName As String, TemplateType As String, Template_Heading As String, FileInfo As Boolean, Enterpriseinfo As Boolean, IndexSheet As Boolean, ResultWorkBookPath As String, ResultWorkbookOpenStatus As Boolean)
        Try
            ' These shared condition strings are changed from Nothing to "" so that they hold a
            ' string from here on.
            If IsNothing(ALgReActualcond) Then
                ALgReActualcond = ""
            End If
            If IsNothing(ALgReCondtoDisp) Then
                ALgReCondtoDisp = ""
            End If
            Dim Sql As String = Nothing
            Try
                ' GetCompanyNumber first resets TCAAT_CompanyNumber to Nothing, so the value used
                ' at the task insert is either fresh or empty, never left over from an earlier
                ' run.
                Call GetCompanyNumber()
            Catch ex As Exception
            End Try
            Using oledb_cn As New OleDbConnection
                oledb_cn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;"

                oledb_cn.Open()
                Dim myDate As Date
                myDate = Date.Now.Date
                Dim Acdr As OleDbDataReader
                Sql = Nothing

                ' OLE DB matches ? placeholders by position, not by name. The four AddWithValue
                ' calls below must therefore stay in the order name, type, heading, path. The date
                ' is written as an Access #...# literal with month first in every culture. The
                ' three Booleans become True/False text, and Test_Type is always 1.
                Sql = "Insert Into [TCT_Template_Creation] ([Template_Name],[Template_Type],[Template_Heading],[Performed_Date],[File_Info],[Enterprise_Info],[Index_Sheet],[Test_Type],[Result_WorkBook_Path],[Result_WorkBook_Open_Status]) values (?,?,?,#" & myDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture) & "#," & FileInfo & "," & Enterpriseinfo & "," & IndexSheet & ",1,?," & ResultWorkbookOpenStatus & ")"

                Using Acccmd As OleDbCommand = New OleDbCommand(Sql)

                    Using AccDA As OleDbDataAdapter = New OleDbDataAdapter
                        Acccmd.Connection = oledb_cn
                        Acccmd.Parameters.AddWithValue("@TemplateName", If(TemplateName, ""))
                        Acccmd.Parameters.AddWithValue("@TemplateType", If(TemplateType, ""))
                        Acccmd.Parameters.AddWithValue("@TemplateHeading", If(Template_Heading, ""))
                        Acccmd.Parameters.AddWithValue("@ResultWorkBookPath", If(ResultWorkBookPath, ""))
                        Acccmd.ExecuteNonQuery()
                    End Using
                End Using

                ''Fetch Temp_ID

                Sql = Nothing
                ' This takes the largest Temp_ID among today's rows. It is the header row just
                ' inserted when IDs rise with each insert. The aggregate returns one row, so the
                ' loop assigns Temp_ID once.
                Sql = "Select max(Temp_ID) from [TCT_Template_Creation] where  [Performed_Date] = #" & myDate.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture) & "# "

                Using Acccmd As OleDbCommand = New OleDbCommand(Sql)

                    Acccmd.Connection = oledb_cn
                    Acdr = Acccmd.ExecuteReader()
                    While Acdr.Read()
                        Temp_ID = Acdr(0)
                    End While
                    Acdr.Close()
                End Using

                '''' Insert into table TCAAT_MultiThread
                For Each row As DataRow In TCT_Insert_Template_Datatable.Rows
                    Sql = Nothing
                    ' The ten ? before Temp_ID map in order to Function_Name through VchType, then
                    ' StartDate and EndDate. Task_Date comes from Access Now(), and Temp_ID is put
                    ' into the text directly. The last ? takes the company number.
                    Sql = "Insert into [TCAAT_MultiThread] ([Function_Name],[CompanyName],[Query_SOAP_Req],[Cond],[CheckOptions],[MonthWise],[IncrVal],[VchType],[Task_Date],[StartDate],[EndDate],[TCT_Temp_ID],[CompanyNumber]) Values (?,?,?,?,?,?,?,?,Now(),?,?," & Temp_ID & ",?)"
                    Using Acccmd As OleDbCommand = New OleDbCommand(Sql)

                        Using AccDA As OleDbDataAdapter = New OleDbDataAdapter
                            Acccmd.Connection = oledb_cn
                            ' Columns 0 to 9 of each DataTable row fill the first ten placeholders
                            ' in column order, each as text. The table therefore needs at least
                            ' ten columns, in the same order as the column list above.
                            For p = 0 To 9
                                Acccmd.Parameters.AddWithValue("@p" & p, row.Item(p).ToString())
                            Next
                            Acccmd.Parameters.AddWithValue("@CompanyNumber", If(TCAAT_CompanyNumber, ""))
                            Acccmd.ExecuteNonQuery()
                        End Using
                    End Using
                Next
                oledb_cn.Close()
            End Using
        Catch ex As Exception
            ' Errors from opening the database, the inserts or reading Temp_ID all end here with
            ' only a message box. Nothing is rethrown to the caller.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    ''' <summary>
    ''' This reads $CompanyNumber for each company open in Tally and joins the values with commas,
    ''' for example "10001,10002". It stores the result in TCAAT_CompanyNumber, which stays Nothing
    ''' on any failure.
    ''' </summary>
    Public Shared Sub GetCompanyNumber()
        '''For getting CompanyNumber
        TCAAT_CompanyNumber = Nothing
        Try
            Dim CNumber As String = Nothing
            Dim oldb_cn As New Odbc.OdbcConnection
            Try
                Dim readxmlpath As String = Nothing
                ' The DSN is chosen to match the process bitness, as in the other Tally ODBC
                ' calls. If IntPtr.Size is neither 4 nor 8, the connection has no connection
                ' string and Open throws.
                If IntPtr.Size = 4 Then
                    oldb_cn = New OdbcConnection("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oldb_cn = New OdbcConnection("DSN=TallyODBC64_9000;")

                End If

                oldb_cn.Open()

                Dim myodbcoommand As New Odbc.OdbcCommand("Select $CompanyNumber from Company", oldb_cn)
                Dim myodbcdatareader As Odbc.OdbcDataReader = myodbcoommand.ExecuteReader()

                While myodbcdatareader.Read()
                    ' Each value is appended with a trailing comma, which is trimmed after the
                    ' loop. If no rows come back, CNumber is still Nothing, so TrimEnd throws and
                    ' the catch below runs.
                    CNumber = CNumber & myodbcdatareader(0) & ","
                End While
                myodbcdatareader.Close()

                CNumber = CNumber.TrimEnd(",")

                TCAAT_CompanyNumber = CNumber
            Catch ex As Exception
                HttpReplace()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The catch works out the cause in order. If no process named "tally" exists,
                ' Tally is reported as closed. If the connection opened but the query failed, no
                ' company is selected. Otherwise the failure is treated as a bitness mismatch, and
                ' Tally is killed only after two Yes answers.
                Dim Tally() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName("tally")
                If Tally.Length = 0 Then
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GoTo Jump
                ElseIf oldb_cn.State = ConnectionState.Open Then
                    MessageBox.Show("Please Select atleast one Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    GoTo Jump
                Else
                    ''''''Checking for bit mismatch
                    Try
                        Dim BitType As Integer = Nothing
                        If IntPtr.Size = 4 Then

                            BitType = 32
                        ElseIf IntPtr.Size = 8 Then

                            BitType = 64

                        End If
                        Dim myres As DialogResult = MessageBox.Show("Tally & Excel bit architecture mismatch detected. Click YES to resolve this issue or NO to do it later", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                        If myres = DialogResult.Yes Then

                            If Tally.Length > 0 Then
                                Dim myres1 As DialogResult = MessageBox.Show("To resolve this issue Tally needs to be closed, Would you like to continue.Click YES to resolve this issue or No to do it later", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
                                If myres1 = DialogResult.Yes Then
                                    For Each p As Process In Tally
                                        p.Kill()
                                    Next
                                End If
                            End If

                        Else
                            GoTo Jump
                        End If
                    Catch ex1 As Exception

                    End Try
                    GoTo Jump
                End If

            Finally
                ' GoTo Jump leaves the Try block, so this Finally still runs and closes the
                ' connection on every path.
                oldb_cn.Close()
            End Try
        Catch ex As Exception

            ' This runs only for exceptions that escape the inner Try/Finally, and it shows the
            ' "no company" message.
            HttpReplace()
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Please Select atleast one Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
' Every handled failure jumps here, so the method ends without rethrowing.
Jump:
    End Sub
    ''' <summary>
    ''' This returns a SELECT that groups tabname by DB_FirstFld. It gives each group's row count
    ''' and its percentage of the total filtered count. For each comma-separated field in
    ''' DB_SecondFld, it also gives the group sum and its percentage of that field's overall total.
    ''' It returns Nothing if a step throws before the final string is built.
    ''' </summary>
    Public Shared Function DB_Summary() As String
        Dim FirstSql1 As String
        FirstSql1 = Nothing
        Dim OleConnection1 As New OleDbConnection
        Try
            If gREeCAATDemo = True Then
                ' In demo mode the data is read from the Access file. Otherwise s is opened as an
                ' Excel workbook through ACE, with the first row as headers.
                OleConnection1 = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Else
                OleConnection1 = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            End If
            OleConnection1.Open()
            Dim AccessCommad As OleDbCommand
            Dim AccessQuery As String
            Dim AccessDataReader As OleDbDataReader

            Dim GroupbySQL As String = ""
            Dim sumValues As New ArrayList
            Dim SumOfstr As String = ""
            Dim GroupbystrtotalField As String = ""
            Try

                ' For example, "Debit,Credit" gives "sum([Debit]),sum([Credit])". If DB_SecondFld
                ' is Nothing, Split throws. The inner catch then leaves GroupbySQL as "", and the
                ' query has only the count columns.
                Dim arr As String() = DB_SecondFld.Split(New Char() {","c})

                For i = 0 To arr.Count - 1
                    SumOfstr = SumOfstr + "sum([" + arr.ElementAt(i) + "])" + ","
                    GroupbystrtotalField = GroupbystrtotalField + "," + arr.ElementAt(i) + ""
                Next

                SumOfstr = SumOfstr.TrimEnd(",")
                GroupbystrtotalField = GroupbystrtotalField.TrimEnd(",")

                ' The totals use the same gReActualcond filter as the final query, so percentages
                ' are shares of the filtered rows only.
                AccessQuery = "select " + AddSQLQuotes(SumOfstr) + " from [" + tabname + "] " + gReActualcond
                AccessCommad = New OleDbCommand(AccessQuery, OleConnection1)
                AccessDataReader = AccessCommad.ExecuteReader()
                AccessDataReader.Read().ToString()
                For i = 1 To AccessDataReader.FieldCount
                    ' Each total goes through text into an Int64. A total of 0 is stored as 1, so
                    ' the later divisor is never zero and the percentage comes out as 0. A null
                    ' total gives "", which fails conversion and sends control to the inner catch.
                    Dim res As Int64 = AccessDataReader(i - 1).ToString()
                    sumValues.Add(IIf(res = 0, 1, res))
                Next
                AccessDataReader.Close()


                For i = 0 To arr.Count - 1
                    Try
                        ' For Debit with a total of 5000, this adds "sum([Debit]) as [SumOfDebit]
                        ' ,sum([Debit])*100.00000/5000 as [PercentageOfDebit]". The decimal
                        ' literal keeps the division fractional. Each field has its own Try, so a
                        ' field with no matching total is left out and the others stay.
                        GroupbySQL = GroupbySQL + "sum([" + arr.ElementAt(i) + "]) as [SumOf" + arr.ElementAt(i) + "] ," + "sum([" + arr.ElementAt(i) + "])" + "*100.00000/" & sumValues(i) & " as [PercentageOf" + arr.ElementAt(i) + "]" + ","
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try

                Next
                GroupbySQL = GroupbySQL.TrimEnd(",")

            Catch ex As Exception

            End Try


            ' MainTotal is the filtered row count. With 250 rows, each group's percentage becomes
            ' COUNT(...)*100.00000/250.00000.
            AccessQuery = "select COUNT(*) FROM [" + tabname + "] " + gReActualcond + ""
            AccessCommad = New OleDbCommand(AccessQuery, OleConnection1)
            AccessDataReader = AccessCommad.ExecuteReader()
            AccessDataReader.Read()
            Dim MainTotal As Int64 = AccessDataReader(0)
            AccessDataReader.Close()

            ' The reads are finished, so the connection is closed before the strings are built.
            ' The Close in Finally then finds it already closed.
            OleConnection1.Close()

            ' This makes the alias suffix from the field reference. For example, "[Ledger Name]"
            ' becomes "LedgerName", giving ClassifyOn_LedgerName, CountOfLedgerName and
            ' PercentageOfLedgerName.
            Dim str As String = DB_FirstFld
            str = str.TrimStart("[")
            str = str.TrimEnd("]")
            str = str.TrimStart("'")
            str = str.Replace(" ", "")
            If GroupbySQL = "" Then
                ' In Access, isnull() returns True or False and never Null. COUNT(isnull(x))
                ' therefore counts every row in a group, including the group whose key is null.
                FirstSql1 = "Select  " + DB_FirstFld + " as ClassifyOn_" + str + ",COUNT(isnull(" + DB_FirstFld + ")) as CountOf" + str + ",COUNT(isnull(" + DB_FirstFld + "))*100.00000/" & MainTotal & ".00000    as PercentageOf" + str + " FROM [" + tabname + "] " + gReActualcond + " group by " + DB_FirstFld + " order by " + DB_FirstFld + " Asc"
            Else
                FirstSql1 = "Select  " + DB_FirstFld + " as ClassifyOn_" + str + ",COUNT(isnull(" + DB_FirstFld + ")) as CountOf" + str + ",COUNT(isnull(" + DB_FirstFld + "))*100.00000/" & MainTotal & ".00000    as PercentageOf" + str + "," + GroupbySQL + " FROM [" + tabname + "] " + gReActualcond + " group by " + DB_FirstFld + " order by " + DB_FirstFld + " Asc"
            End If

        Catch ex As Exception

        Finally
            OleConnection1.Close()
        End Try

        ' DrilFileName is set even when building failed and the return value is Nothing.
        DrilFileName = tabname

        Return FirstSql1
    End Function
    ''' <summary>
    ''' This follows DB_Summary, but DB_SecondFld is treated as one field name and is not split. A
    ''' comma inside it would end up inside the brackets, and the only total used is sumValues(0).
    ''' </summary>
    Public Shared Function InOut_Flow() As String
        Dim FirstSql1 As String
        FirstSql1 = Nothing
        Dim OleConnection1 As New OleDbConnection
        Try
            If gREeCAATDemo = True Then
                OleConnection1 = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Else
                OleConnection1 = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            End If
            OleConnection1.Open()
            Dim AccessCommad As OleDbCommand
            Dim AccessQuery As String
            Dim AccessDataReader As OleDbDataReader

            Dim GroupbySQL As String = ""
            Dim sumValues As New ArrayList
            Dim SumOfstr As String = ""
            Dim GroupbystrtotalField As String = ""
            Try


                SumOfstr = SumOfstr + "sum([" + DB_SecondFld + "])" + ","
                GroupbystrtotalField = GroupbystrtotalField + "," + DB_SecondFld + ""

                SumOfstr = SumOfstr.TrimEnd(",")
                GroupbystrtotalField = GroupbystrtotalField.TrimEnd(",")

                AccessQuery = "Select " + AddSQLQuotes(SumOfstr) + " from [" + tabname + "] " + gReActualcond
                AccessCommad = New OleDbCommand(AccessQuery, OleConnection1)
                AccessDataReader = AccessCommad.ExecuteReader()
                AccessDataReader.Read().ToString()
                For i = 1 To AccessDataReader.FieldCount
                    Dim res As Int64 = AccessDataReader(i - 1).ToString()
                    sumValues.Add(IIf(res = 0, 1, res))
                Next
                AccessDataReader.Close()

                Try
                    ' There is a single summed field, so its percentage divides by the first and
                    ' only total read above.
                    GroupbySQL = GroupbySQL + "sum([" + DB_SecondFld + "]) as [SumOf" + DB_SecondFld + "] ," + "sum([" + DB_SecondFld + "])" + "*100.00000/" & sumValues(0) & " as [PercentageOf" + DB_SecondFld + "]" + ","
                Catch ex As Exception
                    Console.WriteLine(ex.Message)
                End Try


                GroupbySQL = GroupbySQL.TrimEnd(",")

            Catch ex As Exception

            End Try


            AccessQuery = "select COUNT(*) FROM [" + tabname + "] " + gReActualcond + ""
            AccessCommad = New OleDbCommand(AccessQuery, OleConnection1)
            AccessDataReader = AccessCommad.ExecuteReader()
            AccessDataReader.Read()
            Dim MainTotal As Int64 = AccessDataReader(0)
            AccessDataReader.Close()

            OleConnection1.Close()

            Dim str As String = DB_FirstFld
            str = str.TrimStart("[")
            str = str.TrimEnd("]")
            str = str.TrimStart("'")
            str = str.Replace(" ", "")
            If GroupbySQL = "" Then
                FirstSql1 = "select  " + DB_FirstFld + " as ClassifyOn_" + str + ",COUNT(isnull(" + DB_FirstFld + ")) as CountOf" + str + ",COUNT(isnull(" + DB_FirstFld + "))*100.00000/" & MainTotal & ".00000    as PercentageOf" + str + " FROM [" + tabname + "] " + gReActualcond + " group by " + DB_FirstFld + " order by " + DB_FirstFld + " Asc"
            Else
                FirstSql1 = "select  " + DB_FirstFld + " as ClassifyOn_" + str + ",COUNT(isnull(" + DB_FirstFld + ")) as CountOf" + str + ",COUNT(isnull(" + DB_FirstFld + "))*100.00000/" & MainTotal & ".00000    as PercentageOf" + str + "," + GroupbySQL + " FROM [" + tabname + "] " + gReActualcond + " group by " + DB_FirstFld + " order by " + DB_FirstFld + " Asc"
            End If
        Catch ex As Exception

        Finally
            OleConnection1.Close()
        End Try

        DrilFileName = tabname

        Return FirstSql1
    End Function


    ''' <summary>
    ''' This needs no connection. It groups rows by datediff('m', 0, date), the number of whole
    ''' months since the Access zero date. dateadd turns that offset back into an 'mmm' month name
    ''' and a four-digit year, so dates in the same calendar month share one row. Rows with a null
    ''' date get "" for both.
    ''' </summary>
    Public Shared Function Monthly_Report1() As String
        Dim FirstSql1 As String
        ' Only the trailing comma is removed, so a list such as "[A],[B]," becomes "[A],[B]"
        ' before it goes into the GROUP BY.
        If gReGroupBy = Nothing Then
        Else
            gReGroupBy = gReGroupBy.TrimEnd(",")
        End If

        Try

            ' The placeholder text means no extra grouping. In that case only gRePeriodType is
            ' selected and only MonthOffset is grouped.
            If gReGroupBy = "[Please select group by field]" Then

                FirstSql1 = "SELECT  iif(x.MonthOffset is null,""""," + "(format(dateadd('m', x.MonthOffset,0),'mmm'))) as [Month]" + " ," + "iif(x.MonthOffset is null,""""," + "(datepart('yyyy',dateadd('m', x.MonthOffset,0)))) as [Year], " + gRePeriodType + " FROM (SELECT datediff('m',0, " + gReFirstFld + ")" + " as MonthOffset, " + gReSecFld + "  FROM [" + tabname + "] " + gReActualcond + ") x GROUP BY MonthOffset ORDER BY MonthOffset"

            ElseIf gReGroupBy <> Nothing Then
                ' When gReGroupBy is Nothing or "", VB treats both as equal to Nothing, so neither
                ' branch runs and the function returns Nothing.
                FirstSql1 = "SELECT  iif(x.MonthOffset is null,""""," + "(format(dateadd('m', x.MonthOffset,0),'mmm'))) as [Month]" + " ,  " + "iif(x.MonthOffset is null,""""," + "(datepart('yyyy',dateadd('m', x.MonthOffset,0)))) as [Year], " + gRePeriodType + "," + gReGroupByQry + " FROM (SELECT datediff('m',0, " + gReFirstFld + ")" + " as MonthOffset, " + gReSecFld + "," + gReGroupBy + "  FROM [" + tabname + "] " + gReActualcond + ") x GROUP BY MonthOffset," + gReGroupBy + " ORDER BY MonthOffset "
            End If
        Catch ex As Exception

        End Try

        DrilFileName = tabname


        Return FirstSql1
    End Function

    ''' <summary>
    ''' This builds the same query as DB_Summary, step for step, from the same shared fields. It
    ''' returns a grouped count and percentage for DB_FirstFld, plus sum and percentage-of-total
    ''' columns for each comma-separated DB_SecondFld field.
    ''' </summary>
    Public Shared Function IEB_Summary() As String
        Dim FirstSql1 As String
        FirstSql1 = Nothing
        Dim OleConnection1 As New OleDbConnection
        Try
            If gREeCAATDemo = True Then
                OleConnection1 = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            Else
                OleConnection1 = New OleDbConnection("Provider=Microsoft.Ace.OLEDB.12.0;Data Source=" & s & ";Extended Properties=""Excel 12.0;HDR=YES;""")
            End If
            OleConnection1.Open()
            Dim AccessCommad As OleDbCommand
            Dim AccessQuery As String
            Dim AccessDataReader As OleDbDataReader

            Dim GroupbySQL As String = ""
            Dim sumValues As New ArrayList
            Dim SumOfstr As String = ""
            Dim GroupbystrtotalField As String = ""
            Try

                Dim arr As String() = DB_SecondFld.Split(New Char() {","c})

                For i = 0 To arr.Count - 1
                    SumOfstr = SumOfstr + "sum([" + arr.ElementAt(i) + "])" + ","
                    GroupbystrtotalField = GroupbystrtotalField + "," + arr.ElementAt(i) + ""
                Next

                SumOfstr = SumOfstr.TrimEnd(",")
                GroupbystrtotalField = GroupbystrtotalField.TrimEnd(",")

                AccessQuery = "select " + AddSQLQuotes(SumOfstr) + " from [" + tabname + "] " + gReActualcond
                AccessCommad = New OleDbCommand(AccessQuery, OleConnection1)
                AccessDataReader = AccessCommad.ExecuteReader()
                AccessDataReader.Read().ToString()
                For i = 1 To AccessDataReader.FieldCount
                    Dim res As Int64 = AccessDataReader(i - 1).ToString()
                    sumValues.Add(IIf(res = 0, 1, res))
                Next
                AccessDataReader.Close()


                For i = 0 To arr.Count - 1
                    Try
                        GroupbySQL = GroupbySQL + "sum([" + arr.ElementAt(i) + "]) as [SumOf" + arr.ElementAt(i) + "] ," + "sum([" + arr.ElementAt(i) + "])" + "*100.00000/" & sumValues(i) & " as [PercentageOf" + arr.ElementAt(i) + "]" + ","
                    Catch ex As Exception
                        Console.WriteLine(ex.Message)
                    End Try

                Next
                GroupbySQL = GroupbySQL.TrimEnd(",")

            Catch ex As Exception

            End Try


            ' A failure in this count query is caught by the outer handler, and the function
            ' returns Nothing.
            AccessQuery = "select COUNT(*) FROM [" + tabname + "] " + gReActualcond + ""
            AccessCommad = New OleDbCommand(AccessQuery, OleConnection1)
            AccessDataReader = AccessCommad.ExecuteReader()
            AccessDataReader.Read()
            Dim MainTotal As Int64 = AccessDataReader(0)
            AccessDataReader.Close()

            OleConnection1.Close()

            Dim str As String = DB_FirstFld
            str = str.TrimStart("[")
            str = str.TrimEnd("]")
            str = str.TrimStart("'")
            str = str.Replace(" ", "")
            If GroupbySQL = "" Then
                FirstSql1 = "Select  " + DB_FirstFld + " as ClassifyOn_" + str + ",COUNT(isnull(" + DB_FirstFld + ")) as CountOf" + str + ",COUNT(isnull(" + DB_FirstFld + "))*100.00000/" & MainTotal & ".00000    as PercentageOf" + str + " FROM [" + tabname + "] " + gReActualcond + " group by " + DB_FirstFld + " order by " + DB_FirstFld + " Asc"
            Else
                FirstSql1 = "Select  " + DB_FirstFld + " as ClassifyOn_" + str + ",COUNT(isnull(" + DB_FirstFld + ")) as CountOf" + str + ",COUNT(isnull(" + DB_FirstFld + "))*100.00000/" & MainTotal & ".00000    as PercentageOf" + str + "," + GroupbySQL + " FROM [" + tabname + "] " + gReActualcond + " group by " + DB_FirstFld + " order by " + DB_FirstFld + " Asc"
            End If

        Catch ex As Exception

        Finally
            OleConnection1.Close()
        End Try

        DrilFileName = tabname

        Return FirstSql1
    End Function

#End Region
End Class
