' Records completed analysis runs in the local Access database or in shared in-memory tables, and
' switches the add-in's ribbon groups on or off. The table writers take their values from shared
' fields set by the calling analysis and swap any null string for "". They skip logging during a
' rerun. The Access writers open a fresh connection for each write and bind values by position.
' The file also reads and writes a user folder path in the registry, and compares a registration
' day, month and year against today's date.
Imports System.Threading
Imports System.Data.OleDb
Imports Microsoft.Win32

Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Does nothing when a rerun is in progress, so replayed runs are not logged again. Otherwise
    ''' it closes the progress bar and then writes the run to both Access tables.
    ''' </summary>
    Public Shared Sub TCAAT_AddTo_Table(Optional Count As Integer = 0)
        'Close Progress Bar Form
        If gReReRunStatus = True Then Exit Sub
        EndProgressBar()
        TCAAT_InsertToTable(Count)
    End Sub
    ''' <summary>
    ''' Each of the two inserts sits in its own Try. If the rerun-master insert fails, the
    ''' activity-log insert still runs. Every error is swallowed, so the caller gets no sign that a
    ''' write failed.
    ''' </summary>
    Public Shared Sub TCAAT_InsertToTable(Optional Count As Integer = 0)
        '####################################################################################################
        'This sub will store the information for rerun Execution
        'it will store the information like Function Name actual and Simple
        'In Mst Table
        '####################################################################################################


        If IsNothing(ALgReActualcond) Then
            ' Normalises the shared condition fields to "" so later code that reads them never
            ' sees Nothing.
            ALgReActualcond = ""
        End If
        If IsNothing(ALgReCondtoDisp) Then
            ALgReCondtoDisp = ""
        End If

        Dim str As String = Nothing
        Try
            Dim cn As New OleDbConnection
            cn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + "C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb" + ";Jet OLEDB:Database Password=;"
            cn.Open()

            Dim Cmd As OleDbCommand = Nothing
            ' OleDb binds "?" placeholders by order, not by name, so the AddWithValue calls below
            ' must follow the column order. TaskDate comes from Access's own now() and has no
            ' parameter.
            str = "Insert into [TCAAT_ReRunMst] ([TblNo],[CompanyName],[Qry_SOAP],[TaskDate],[ActualFuncName]) Values (?,?,?,now(),?)"
            Try
                Cmd = New OleDbCommand(str, cn)
                Cmd.Parameters.AddWithValue("?", If(GFName, ""))
                Cmd.Parameters.AddWithValue("?", If(ALgReFirstFld, ""))
                Cmd.Parameters.AddWithValue("?", If(ALgReSecFld, ""))
                Cmd.Parameters.AddWithValue("?", If(ALgReintFld, ""))
                Cmd.ExecuteScalar()
                Cmd.Cancel()
                cn.Close()
            Catch ex As Exception
                Cmd.Cancel()
                cn.Close()
            End Try
        Catch ex As Exception
        End Try


        '####################################################################################################
        'This sub will store the information into Activity Log Table
        'it will store the information like Function Name actual and Simple
        str = ""
        Try
            Dim cn As New OleDbConnection
            cn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + "C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb" + ";Jet OLEDB:Database Password=;"
            cn.Open()

            Dim Cmd As OleDbCommand = Nothing
            ' Follows the same pattern as the first insert but adds workbook, sheet and file path.
            ' It shares TblNo, CompanyName and Qry_SOAP with the rerun row, so the two rows carry
            ' the same key values.
            str = "Insert into [TCAAT_Act_Log] ([TblNo],[CompanyName],[Qry_SOAP],[TaskDate],[WorkbookName],[WorkSheetName],[FilePath]) Values (?,?,?,now(),?,?,?)"
            Try
                Cmd = New OleDbCommand(str, cn)
                Cmd.Parameters.AddWithValue("?", If(GFName, ""))
                Cmd.Parameters.AddWithValue("?", If(ALgReFirstFld, ""))
                Cmd.Parameters.AddWithValue("?", If(ALgReSecFld, ""))
                Cmd.Parameters.AddWithValue("?", If(ActivityLogWrkBkName, ""))
                Cmd.Parameters.AddWithValue("?", If(ActivityLogWrkShtName, ""))
                Cmd.Parameters.AddWithValue("?", If(ActivityLogFilePath, ""))
                Cmd.ExecuteScalar()
                Cmd.Cancel()
                cn.Close()
            Catch ex As Exception
                Cmd.Cancel()
                cn.Close()
            End Try
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Closes the progress bar and then queues the run as a row in TCT_Insert_Template_Datatable
    ''' instead of writing it to the database.
    ''' </summary>
    Public Shared Sub TCT_WorkGroundWorker(Optional count As Integer = 0)
        '####################################################################################################

        'Close Progress Bar Form
        EndProgressBar()
        TCT_WorkGroundWorker_InsertToTable(count)
        '####################################################################################################

    End Sub
    Public Shared Sub TCT_WorkGroundWorker_InsertToTable(Optional Count As Integer = 0)
        '####################################################################################################

        If IsNothing(ALgReActualcond) Then
            ALgReActualcond = ""
        End If
        If IsNothing(ALgReCondtoDisp) Then
            ALgReCondtoDisp = ""
        End If
        Try
            ' A table number of 0 is treated as unset and takes the current file number.
            If gReTblNo = 0 Then
                gReTblNo = gCurrentFileNo
            End If
            Dim str As String = Nothing
            ' In VB, comparing a String to Nothing is also true for "", so both null and empty end
            ' up as "".
            If gReGroupBy = Nothing Then
                gReGroupBy = ""
            End If
            If gReintFld = Nothing Then
                gReintFld = ""
            End If

            ' In edit mode the old row is removed before the new one is added. The edited entry
            ' therefore moves to the end of the table rather than keeping its position. If
            ' temp_row_Index is out of range, RemoveAt throws, the Catch swallows it, and no row
            ' is added.
            If temp_Edit_Template = True Then
                TCT_Insert_Template_Datatable.Rows.RemoveAt(temp_row_Index)
            End If

            ' The values are positional and must match the column order of
            ' TCT_Insert_Template_Datatable. The timestamp is taken here, at queue time.
            TCT_Insert_Template_Datatable.Rows.Add(GFName, ALgReFirstFld, ALgReSecFld, gReintFld, ALgRePeriodType, gReGroupBy, ALgReIncrVal, ALgReCondtoDisp, Date.Now, ALgReMaxVal, ALgReMinVal)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Only closes the progress bar. The database writes are done separately by
    ''' TCAAT_Multi_Thread_InsertToTable.
    ''' </summary>
    Public Shared Sub TCAAT_Multi_Thread_Table(Optional Count As Integer = 0)
        '#######################################################################################
        'Close Progress Bar Form
        EndProgressBar()
        '#######################################################################################
    End Sub
    ''' <summary>
    ''' Writes three linked things: a template row, a lookup of that row's id, and a
    ''' TCAAT_MultiThread row that stores the id. Unlike the other writers it has no Catch around
    ''' the database work. A failed Open or insert propagates to the caller, and the Finally block
    ''' only closes the connection.
    ''' </summary>
    Public Shared Sub TCAAT_Multi_Thread_InsertToTable(ByVal TemplateType As String, ByVal Template_Heading As String, ByVal FileInfo As Boolean, ByVal Enterpriseinfo As Boolean, ByVal IndexSheet As Boolean, ByVal ResultWorkBookPath As String, ByVal ResultWorkbookOpenStatus As Boolean)
        '********************************************************************
        If IsNothing(ALgReActualcond) Then
            ALgReActualcond = ""
        End If
        If IsNothing(ALgReCondtoDisp) Then
            ALgReCondtoDisp = ""
        End If
        Dim str As String = Nothing
        '###################################################################################################################################################
        Try
            ' Runs before the final insert, which reads TCAAT_CompanyNumber. Any error here is
            ' ignored.
            GetCompanyNumber()
        Catch ex As Exception

        End Try
        '# Insert Template Creation Table First when it is not multi thread option
        Dim cn_1 As New OleDbConnection
        cn_1.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" + "C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb" + ";Jet OLEDB:Database Password=;"
        cn_1.Open()
        Try
            Dim todaysdate As Date = DateTime.Now.Date
            str = Nothing
            ' Performed_Date is written as a #MM/dd/yyyy# date literal rather than a parameter. The
            ' select below rebuilds the same literal to find this row again.
            str = "Insert Into [TCT_Template_Creation] ([Template_Name],[Template_Type],[Template_Heading],[Performed_Date],[File_Info],[Enterprise_Info],[Index_Sheet],[Test_Type],[Result_WorkBook_Path],[Result_WorkBook_Open_Status]) values (?,?,?,#" & todaysdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#,?,?,?,1,?,?)"
            Using comm As New OleDbCommand(str)
                Using da As New OleDbDataAdapter
                    comm.Connection = cn_1
                    comm.Parameters.AddWithValue("?", If(GFName, ""))
                    comm.Parameters.AddWithValue("?", If(TemplateType, ""))
                    comm.Parameters.AddWithValue("?", If(Template_Heading, ""))
                    comm.Parameters.AddWithValue("?", FileInfo)
                    comm.Parameters.AddWithValue("?", Enterpriseinfo)
                    comm.Parameters.AddWithValue("?", IndexSheet)
                    comm.Parameters.AddWithValue("?", If(ResultWorkBookPath, ""))
                    comm.Parameters.AddWithValue("?", ResultWorkbookOpenStatus)
                    comm.ExecuteNonQuery()
                End Using
            End Using
            str = Nothing
            ' Takes the highest Temp_ID among rows dated today, which is how the row just inserted
            ' is found. The literal must be built exactly as in the insert. For example, day 5 of
            ' month 3 gives #03/05/yyyy# with the invariant culture in both statements.
            str = "Select max(Temp_ID) from [TCT_Template_Creation] where  [Performed_Date] = #" & todaysdate.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#  "
            Dim cmd As OleDbCommand
            cmd = New OleDbCommand(str)
            Dim objreader As OleDbDataReader = Nothing
            Try
                cmd.Connection = cn_1
                objreader = cmd.ExecuteReader
                ' MAX returns a single row, so the loop assigns Temp_ID once.
                Do While objreader.Read
                    Temp_ID = objreader(0)
                Loop
                objreader.Close()
            Finally
                If objreader IsNot Nothing Then objreader.Close()
                If Not cmd Is Nothing Then
                    CType(cmd, IDisposable).Dispose()
                End If
            End Try


            str = Nothing
            ' Temp_ID is joined into the SQL text rather than bound, and it links this row to the
            ' template row. There are eleven "?" placeholders, filled in order. By position,
            ' gReMaxVal goes into StartDate and gReMinVal into EndDate.
            str = "Insert into [TCAAT_MultiThread] ([Function_Name],[CompanyName],[Query_SOAP_Req],[Cond],[CheckOptions],[MonthWise],[IncrVal],[VchType],[Task_Date],[StartDate],[EndDate],[TCT_Temp_ID],[CompanyNumber]) Values (?,?,?,?,?,?,?,?,Now(),?,?," & Temp_ID & ",?)"

            Using comm As New OleDbCommand(str)
                Using da As New OleDbDataAdapter
                    comm.Connection = cn_1
                    comm.Parameters.AddWithValue("?", If(GFName, ""))
                    comm.Parameters.AddWithValue("?", If(ALgReFirstFld, ""))
                    comm.Parameters.AddWithValue("?", If(ALgReSecFld, ""))
                    comm.Parameters.AddWithValue("?", If(gReintFld, ""))
                    comm.Parameters.AddWithValue("?", If(ALgRePeriodType, ""))
                    comm.Parameters.AddWithValue("?", If(gReGroupBy, ""))
                    comm.Parameters.AddWithValue("?", If(ALgReIncrVal, ""))
                    comm.Parameters.AddWithValue("?", If(ALgReCondtoDisp, ""))
                    comm.Parameters.AddWithValue("?", If(gReMaxVal, ""))
                    comm.Parameters.AddWithValue("?", If(gReMinVal, ""))
                    comm.Parameters.AddWithValue("?", If(TCAAT_CompanyNumber, ""))
                    comm.ExecuteNonQuery()
                End Using
            End Using
        Finally
            cn_1.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Checks the same rerun guard as TCAAT_AddTo_Table and otherwise only closes the progress bar.
    ''' It does not call InsertTo_TemplateLog.
    ''' </summary>
    Public Shared Sub AddTo_TemplateLog(Optional Count As Integer = 0)
        If gReReRunStatus = True Then Exit Sub
        EndProgressBar()
    End Sub
    ''' <summary>
    ''' Appends one row describing the analysed sheet and its settings to
    ''' temp_Insert_Template_Datatable. In edit mode it first replaces the row at temp_row_Index.
    ''' Every failure is swallowed, and in that case no row is added.
    ''' </summary>
    Public Shared Sub InsertTo_TemplateLog(Optional Count As Integer = 0)
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        If IsNothing(ALgReActualcond) Then
            ALgReActualcond = ""
        End If
        If IsNothing(ALgReCondtoDisp) Then
            ALgReCondtoDisp = ""
        End If
        Try

            If gReTblNo = 0 Then
                gReTblNo = gCurrentFileNo
            End If
            ' Splits the full path in s on backslashes so the last piece is the file name. For
            ' example, "C:\a\b.xlsx" gives "b.xlsx". If s is Nothing, Split throws and the outer
            ' Catch skips the row.
            Dim FilePathSplit() = s.Split(CType("\", Char))
            Dim str As String = Nothing
            If gReGroupBy = Nothing Then
                gReGroupBy = ""
            End If
            If gReintFld = Nothing Then
                gReintFld = ""
            End If

            '###########################################################################################
            Dim _gRESelFld_ToDis As String
            Try
                ' Joins the selected fields into one comma list. For example, items A and B give
                ' "A,B," and the trim makes that "A,B". With an empty list the string stays
                ' Nothing, TrimEnd throws, and the inner Catch leaves it Nothing. The row is still
                ' added.
                For Count1 As Integer = 0 To gRESelFld_ToDis.Count - 1
                    _gRESelFld_ToDis = _gRESelFld_ToDis & gRESelFld_ToDis.Item(Count1).ToString & ","
                Next
                _gRESelFld_ToDis = _gRESelFld_ToDis.TrimEnd(",")
            Catch ex As Exception

            End Try
            '###########################################################################################
            If temp_Edit_Template = True Then
                temp_Insert_Template_Datatable.Rows.RemoveAt(temp_row_Index)
            End If
            ' The values are positional and must match the table's column order. The sheet name
            ' has its trailing "$" removed ("Sales$" becomes "Sales") and is used in three
            ' columns. gReGroupBy appears twice, and Count is the fifth value.
            temp_Insert_Template_Datatable.Rows.Add("", s, tabname.TrimEnd("$"), temp_GFunName, Count, Date.Now, tabname.TrimEnd("$"), FilePathSplit(FilePathSplit.Length - 1), "", GFName, gReGroupBy, ALgReFirstFld, ALgReSecFld, ALgReMinVal, ALgReMaxVal, ALgReIncrVal, ALgRePeriodType, FormatSQLQuote(ALgReCondtoDisp), FormatSQLQuote(ALgReActualcond), ALgReRngFrom, ALgReRngTo, tabname.TrimEnd("$"), ALgReActualFuncName, gReGroupBy, gReintFld, gCFTopLastOptions, _gRESelFld_ToDis, ALgLowerBound, AlgUpperBound, "", "", T_ID, AID, Test_ID)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns the ULOC value from the current user's registry key. If that key or value is
    ''' missing, it reads the local machine key instead. If neither yields a value, or the local
    ''' machine key is absent and the resulting exception is caught, it returns Nothing.
    ''' </summary>
    Public Shared Function Load_UserLocation_For_Template() As String
        Dim locationOut As String = Nothing
        Try
            '''''''''''''''''' To Get Path Of User Provided Investigation
            Dim Regpath As String
            Regpath = "MicrosoftWave3XL\\JavaVM"
            Dim crRegKey As RegistryKey
            'opening subkey
            crRegKey = Registry.CurrentUser.OpenSubKey("Software\" & Regpath, False)
            'Reading value of Subkey-ULOC that contains the location of the folder containing the User provided Investigation and analysis
            Dim locationVal As String = Nothing

            ' When the current-user key does not exist, crRegKey is Nothing and this read is
            ' skipped, which leads to the machine-wide fallback below.
            If crRegKey IsNot Nothing Then locationVal = crRegKey.GetValue("ULOC")
            If locationVal Is Nothing Then
                crRegKey = Registry.LocalMachine.OpenSubKey("Software\" & Regpath, False)
                locationVal = crRegKey.GetValue("ULOC")
            End If
            ' An empty ULOC value also counts as Nothing here, because of VB string comparison
            ' with Nothing.
            If locationVal = Nothing Then
                locationOut = Nothing
            Else
                locationOut = locationVal
            End If
            locationOut = locationOut

            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Catch ex As Exception
            locationOut = locationOut
        End Try
        Return locationOut
    End Function
    ''' <summary>
    ''' Writes ULOC only under the current user and opens the key for writing. The key is not
    ''' created. If it is absent, OpenSubKey returns Nothing, SetValue throws, and the swallowed
    ''' exception means nothing is stored.
    ''' </summary>
    Public Shared Sub Set_RegistryKey_For_UserLocation(ByVal Location As String)
        Try
            '''''''''''''''''' To Set Path Of User Provided Investigation
            Dim Regpath As String
            Regpath = "MicrosoftWave3XL\\JavaVM"
            Dim crRegKey As RegistryKey
            'opening subkey
            crRegKey = Registry.CurrentUser.OpenSubKey("Software\" & Regpath, True)
            crRegKey.SetValue("ULOC", Location)


            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Hides the six working groups and shows only the activation group. unHide_TCAAT_Groups does
    ''' the exact reverse.
    ''' </summary>
    Public Shared Sub Hide_TCAAT_Groups()
        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
        Globals.Ribbons.Ribbon1.Grp_OpenAI.Visible = False
        Globals.Ribbons.Ribbon1.Group_TCAAT_Tools.Visible = False
        Globals.Ribbons.Ribbon1.Group_TCAAT_HelpAndOptions.Visible = False
        Globals.Ribbons.Ribbon1.Group_Activate_Wincaat.Visible = True
    End Sub
    Public Shared Sub unHide_TCAAT_Groups()
        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
        Globals.Ribbons.Ribbon1.Grp_OpenAI.Visible = True
        Globals.Ribbons.Ribbon1.Group_TCAAT_Tools.Visible = True
        Globals.Ribbons.Ribbon1.Group_TCAAT_HelpAndOptions.Visible = True
        Globals.Ribbons.Ribbon1.Group_Activate_Wincaat.Visible = False
    End Sub
    ''' <summary>
    ''' Hides the same six groups as Hide_TCAAT_Groups but leaves the activation group's visibility
    ''' unchanged.
    ''' </summary>
    Public Shared Sub Disable_TCAAT_Menus_on_No_License()
        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = False
        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = False
        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = False
        Globals.Ribbons.Ribbon1.Grp_OpenAI.Visible = False
        Globals.Ribbons.Ribbon1.Group_TCAAT_Tools.Visible = False
        Globals.Ribbons.Ribbon1.Group_TCAAT_HelpAndOptions.Visible = False
    End Sub
    ''' <summary>
    ''' Shows the six working groups and, unlike unHide_TCAAT_Groups, leaves the activation group as
    ''' it is.
    ''' </summary>
    Public Shared Sub Enable_TCAAT_Menus_on_No_License()
        Globals.Ribbons.Ribbon1.Group_TCAAT_DataConversionTool.Visible = True
        Globals.Ribbons.Ribbon1.Group_TCAAT_ImportToTally.Visible = True
        Globals.Ribbons.Ribbon1.Grp_TCAAT_ExportFromTally.Visible = True
        Globals.Ribbons.Ribbon1.Grp_OpenAI.Visible = True
        Globals.Ribbons.Ribbon1.Group_TCAAT_Tools.Visible = True
        Globals.Ribbons.Ribbon1.Group_TCAAT_HelpAndOptions.Visible = True
    End Sub

    ''' <summary>
    ''' Returns True when today's date is earlier than the registered day, month and year, and False
    ''' when it is the same or later. The parts are compared in order (year, then month, then day),
    ''' so a later part decides only when the earlier ones are equal.
    ''' </summary>
    Public Shared Function Local_Check_For_Back_Dated_Validations(ByVal reg_day As String, ByVal reg_month As String, ByVal reg_Year As String) As Boolean
        Dim backdate_status As Boolean

        Dim RegDate As CurrentDate
        RegDate.Day = reg_day
        RegDate.Month = reg_month
        RegDate.Year = reg_Year

        Dim CurrDate As CurrentDate
        CurrDate.Day = Date.Today.Day
        CurrDate.Month = Date.Today.Month
        CurrDate.Year = Date.Today.Year
        Dim newFormat As String

        'Format of Date on System
        newFormat = System.Globalization.CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern

        'DateFormat for checking license status for Wincaat
        Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

        'Checking whether current date is earlier than the registered date
        If CInt(CurrDate.Year) < CInt(RegDate.Year) Then
            backdate_status = True
        ElseIf CInt(CurrDate.Year) = CInt(RegDate.Year) Then
            If CInt(CurrDate.Month) < CInt(RegDate.Month) Then
                backdate_status = True
            ElseIf CInt(CurrDate.Month) = CInt(RegDate.Month) Then
                If CInt(CurrDate.Day) < CInt(RegDate.Day) Then
                    backdate_status = True
                End If
            End If
        End If


        ' backdate_status starts as False by default, so every branch that does not set it returns
        ' False.
        Return backdate_status
    End Function

End Class
