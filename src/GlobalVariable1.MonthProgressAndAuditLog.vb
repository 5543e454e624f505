' Shared helpers for GlobalVariable1 that show per-month loading messages, write audit rows to a
' local Access database, read organization details, check a serial number online, store a
' menu-activation marker and seed registry defaults. Audit logging starts at AddToAuditLog or
' AddToAuditLog1, which return at once during a rerun, call EndProgressBar and hand off to the
' matching InsertToAuditLog method. The insert methods read shared fields (the ALgRe* set,
' gReGroupBy, gReintFld, gRESelFld_ToDis, s, tabname, GFName), so callers must fill these first;
' EmptyAuditLogVariables clears the ALgRe* set between steps. Each string value placed in the
' inserts passes through FormatSQLQuote. Most methods swallow their exceptions, so a failed step
' leaves shared state as it was and the caller is not told.
Imports System.Data.SqlClient
Imports System.Management
Imports System.Data.OleDb
Imports System.Net
Imports System.IO
Imports System.Math

Partial Public Class GlobalVariable1

    ''' <summary>
    ''' Shows the shared processThread indicator with the May message; an exception from Show is
    ''' swallowed, so a failing indicator never interrupts the load that follows.
    ''' </summary>
    Public Shared Sub StartMay()
        Try
            WINCER_PF.processThread.Show("Loading May Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' EndPrb runs before StartMay, so the May message appears only after that call returns. Every
    ''' Start...Progress method below repeats this pair for its own month, and each swallows errors
    ''' from either call.
    ''' </summary>
    Public Shared Sub StartMayProgress()
        Try
            EndPrb()
            StartMay()
        Catch ex As Exception

        End Try

    End Sub
    Public Shared Sub StartJun()
        Try
            WINCER_PF.processThread.Show("Loading June Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartJunProgress()
        Try
            EndPrb()
            StartJun()
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartJul()

        Try
            WINCER_PF.processThread.Show("Loading July Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartJulProgress()
        Try
            EndPrb()
            StartJul()
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartAug()

        Try
            WINCER_PF.processThread.Show("Loading August Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartAugProgress()
        Try
            EndPrb()
            StartAug()
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartSep()

        Try
            WINCER_PF.processThread.Show("Loading September Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartSepProgress()
        Try
            EndPrb()
            StartSep()
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartOct()

        Try
            WINCER_PF.processThread.Show("Loading October Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartOctProgress()
        Try
            EndPrb()
            StartOct()
        Catch ex As Exception

        End Try

    End Sub

    Public Shared Sub StartNov()

        Try
            WINCER_PF.processThread.Show("Loading November Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartNovProgress()
        Try
            EndPrb()
            StartNov()
        Catch ex As Exception

        End Try

    End Sub

    Public Shared Sub StartDec()

        Try
            WINCER_PF.processThread.Show("Loading December Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartDecProgress()
        Try
            EndPrb()
            StartDec()
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartJan()

        Try
            WINCER_PF.processThread.Show("Loading January Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub
    Public Shared Sub StartJanProgress()
        Try
            EndPrb()
            StartJan()
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartFeb()

        Try
            WINCER_PF.processThread.Show("Loading February Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartFebProgress()
        Try
            EndPrb()
            StartFeb()
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartMar()

        Try
            WINCER_PF.processThread.Show("Loading March Results...Please Wait")
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Sub StartMarProgress()
        Try
            EndPrb()
            StartMar()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Resets the audit-log fields to empty strings between steps, including
    ''' ALgReGrowthFactorStatus.
    ''' </summary>
    Public Shared Sub EmptyAuditLogVariables()
        ' Only the ALgRe* and bound fields are cleared. gReGroupBy, gReintFld, gRESelFld_ToDis,
        ' gCFTopLastOptions, GFName and eCAATFamily_FuncName are also read by the inserts, but
        ' they keep their values and must be reset by the caller if a step should not inherit
        ' them.
        ALgReTblNo = "" : ALgReReviewNo = "" : ALgReTskno = "" : ALgRechkFunc = "" : ALgRetypofFunc = "" : ALgReFirstFld = "" : ALgReSecFld = "" : ALgReMinVal = "" : ALgReMaxVal = "" : ALgReIncrVal = "" : ALgRePeriodType = "" : ALgReCondtoDisp = "" : ALgReActualcond = "" : ALgReRngFrom = "" : ALgReRngTo = ""
        ALgReResultType = ""
        ALgReTblName = ""
        ALgReActualTblName = ""
        ALgReActualFuncName = ""
        ALgReTaskDate = ""
        ALgReintFld = ""
        ALgLowerBound = ""
        AlgUpperBound = ""
        ALgReGrowthFactorStatus = ""
    End Sub

    ''' <summary>
    ''' No row is written while gReReRunStatus is True. Otherwise EndProgressBar runs first, then
    ''' the insert. Count is passed through and stored in the ResultType column.
    ''' </summary>
    Public Shared Sub AddToAuditLog(Optional Count As Integer = 0)
        If gReReRunStatus Then Exit Sub
        EndProgressBar()
        InsertToAuditLog(Count)
    End Sub

    ''' <summary>
    ''' Writes one ReRunMst row for the current step and then one eCAATActLog row. Both use the same
    ''' connection, which is opened separately for each write.
    ''' </summary>
    Public Shared Sub InsertToAuditLog(Optional Count As Integer = 0)
        ' The two condition fields are shared, so normalizing them here to empty strings also
        ' changes what later callers read.
        If IsNothing(ALgReActualcond) Then
            ALgReActualcond = ""
        End If
        If IsNothing(ALgReCondtoDisp) Then
            ALgReCondtoDisp = ""
        End If
        Try
            If gReTblNo = 0 Then gReTblNo = gCurrentFileNo
            Dim commandtext As String
            ' s holds the full file path, and the last piece after splitting on backslashes is the
            ' file name: "C:\Audit\Ledger.xlsx" gives split(2) = "Ledger.xlsx", stored as ReviewNo
            ' and as WorkbookName. If s is Nothing, Split throws and the outer Catch drops the
            ' whole log silently.
            Dim Path As String = s
            Dim split() As String = Path.Split("\")

            Dim gABCkNm As String
            gABCkNm = Nothing
            Dim comm As OleDbCommand = Nothing
            ' For a String, "= Nothing" in VB is True for both Nothing and "", so only a Nothing
            ' value actually changes here.
            If gReGroupBy = Nothing Then
                gReGroupBy = ""
            End If
            If gReintFld = Nothing Then
                gReintFld = ""
            End If

            Dim objConnection1 As OleDbConnection
            objConnection1 = New OleDbConnection
            ' If Open fails, the outer Catch ends the method and neither table receives a row.
            objConnection1.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" & _
                    "Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;" & "Jet OLEDB:Database Password=;"
            objConnection1.Open()
            Dim cmd As OleDbCommand = Nothing
            ' Each ALTER adds one Memo column to ReRunMst. When the column already exists, the
            ' statement fails and the empty Catch ignores it, so these run on every call and the
            ' INSERT below can name the columns even on a database that lacked them.
            Try
                commandtext = "Alter table [ReRunMST] add column [GrowthFactorStatus] Memo"
                cmd = New OleDbCommand(commandtext, objConnection1)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception

            End Try
            Try
                commandtext = "Alter table [ReRunMST] add column [gRESelFld_ToDis] Memo"
                cmd = New OleDbCommand(commandtext, objConnection1)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception

            End Try
            Try
                commandtext = "Alter table [ReRunMst] add column [gLowerBound] Memo"
                cmd = New OleDbCommand(commandtext, objConnection1)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception

            End Try
            Try
                commandtext = "Alter table [ReRunMst] add column [gUpperBound] Memo"
                cmd = New OleDbCommand(commandtext, objConnection1)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception

            End Try


            Dim gRESelFld_ToDis1 As String
            gRESelFld_ToDis1 = Nothing
            ' Joins the gRESelFld_ToDis items with commas: "Amount" and "Date" give "Amount,Date,"
            ' and TrimEnd leaves "Amount,Date". With an empty list the loop does nothing, TrimEnd
            ' on Nothing throws, the Catch keeps Nothing, and the column gets ''. TrimEnd removes
            ' every trailing comma, including any that end the last item.
            Try
                For I As Integer = 0 To gRESelFld_ToDis.Count - 1
                    gRESelFld_ToDis1 = gRESelFld_ToDis1 & gRESelFld_ToDis.Item(I).ToString & ","
                Next
                gRESelFld_ToDis1 = gRESelFld_ToDis1.TrimEnd(",")
            Catch ex As Exception

            End Try

            ' Values map to columns by position. TblNo, TblName and ActualTblName all get the
            ' sheet name with trailing "$" removed ("Sheet1$" becomes "Sheet1"). ReviewNo gets the
            ' workbook file name and TaskNo is left empty. chkFunc gets GFName, while typofFunc
            ' and GroupBy both get gReGroupBy. ResultType gets Count, and TaskDate uses the
            ' database's now(). A column added to one list must be added at the same position in
            ' the other.
            commandtext = "INSERT INTO [ReRunMst] ([FilePath],[TblNo]  ,[ReviewNo]  ,[TaskNo],[chkFunc],[typofFunc],[FirstFld],[SecFld],[MinVal],[MaxVal],[IncrVal],[PeriodType],[CondtoDisp],[Actualcond],[RngFrom],[RngTo],[ResultType],[TblName],[ActualTblName],[ActualFuncName],[TaskDate],[GroupBy],[intFld],[gTopSummaryChk],[gRESelFld_ToDis],[gLowerBound],[gUpperBound],[GrowthFactorStatus],[ActualFunctionName])" & _
                        " VALUES    ('" & FormatSQLQuote(s) & "','" & FormatSQLQuote(tabname.TrimEnd("$")) & "','" & FormatSQLQuote(split(split.Length - 1)) & "','" & "','" & FormatSQLQuote(GFName) & "','" & FormatSQLQuote(gReGroupBy) & "','" & FormatSQLQuote(ALgReFirstFld) & "','" & FormatSQLQuote(ALgReSecFld) & "','" & FormatSQLQuote(ALgReMinVal) & "','" & FormatSQLQuote(ALgReMaxVal) & "','" & FormatSQLQuote(ALgReIncrVal) & "','" & FormatSQLQuote(ALgRePeriodType) & "','" & FormatSQLQuote(ALgReCondtoDisp) & "','" & FormatSQLQuote(ALgReActualcond) & "','" & FormatSQLQuote(ALgReRngFrom) & "','" & FormatSQLQuote(ALgReRngTo) & "','" & Count & "','" & FormatSQLQuote(tabname.TrimEnd("$")) & "','" & FormatSQLQuote(tabname.TrimEnd("$")) & "','" & FormatSQLQuote(ALgReActualFuncName) & "',now(),'" & FormatSQLQuote(gReGroupBy) & "','" & FormatSQLQuote(gReintFld) & "','" & FormatSQLQuote(gCFTopLastOptions) & "','" & FormatSQLQuote(gRESelFld_ToDis1) & "','" & FormatSQLQuote(ALgLowerBound) & "','" & FormatSQLQuote(AlgUpperBound) & "','" & FormatSQLQuote(ALgReGrowthFactorStatus) & "','" & FormatSQLQuote(eCAATFamily_FuncName) & "')"

            ' The connection is closed whether or not the INSERT succeeds, which is why the
            ' activity-log block below has to open it again.
            Try
                comm = New OleDbCommand(commandtext, objConnection1)
                comm.ExecuteScalar()
                comm.Cancel()
                objConnection1.Close()
            Catch ex As Exception
                comm.Cancel()
                objConnection1.Close()
            End Try

            Dim commandtext1 As String
            Dim comm1 As OleDbCommand = Nothing
            commandtext1 = Nothing
            'save log in eCAAT Activity Log
            Try
                ' This runs even when the ReRunMst insert failed, because that failure is caught
                ' above. The row records GFName, the sheet name, the workbook file name, the full
                ' path and the current time.
                objConnection1.Open()
                commandtext1 = "INSERT INTO [eCAATActLog] ([FunctionName],[WorksheetName],[WorkbookName],[Filepath],[PerformedAt]) " & _
      "VALUES ('" & FormatSQLQuote(GFName) & "','" & FormatSQLQuote(tabname.TrimEnd("$")) & "','" & FormatSQLQuote(split(split.Length - 1)) & "','" & FormatSQLQuote(s) & "',now())"
                Try
                    comm1 = New OleDbCommand(commandtext1, objConnection1)
                    comm1.ExecuteScalar()
                    comm1.Cancel()
                    objConnection1.Close()
                Catch ex As Exception
                    comm1.Cancel()
                    objConnection1.Close()
                End Try
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Same guard and order as AddToAuditLog, but it routes to InsertToAuditLog1, which writes no
    ''' GrowthFactorStatus value and no eCAATActLog row.
    ''' </summary>
    Public Shared Sub AddToAuditLog1(Optional Count As Integer = 0)
        If gReReRunStatus Then Exit Sub
        EndProgressBar()
        InsertToAuditLog1(Count)
    End Sub

    ''' <summary>
    ''' Matches InsertToAuditLog step for step, except that ALgReGrowthFactorStatus is never read
    ''' and the activity-log insert is absent.
    ''' </summary>
    Public Shared Sub InsertToAuditLog1(Optional Count As Integer = 0)
        If IsNothing(ALgReActualcond) Then
            ALgReActualcond = ""
        End If
        If IsNothing(ALgReCondtoDisp) Then
            ALgReCondtoDisp = ""
        End If
        Try
            If gReTblNo = 0 Then gReTblNo = gCurrentFileNo
            Dim commandtext As String
            Dim Path As String = s
            Dim split() As String = Path.Split("\")

            Dim gABCkNm As String
            gABCkNm = Nothing
            Dim comm As OleDbCommand = Nothing
            If gReGroupBy = Nothing Then
                gReGroupBy = ""
            End If
            If gReintFld = Nothing Then
                gReintFld = ""
            End If

            Dim objConnection1 As OleDbConnection
            objConnection1 = New OleDbConnection
            objConnection1.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;" & _
                    "Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;" & "Jet OLEDB:Database Password=;"
            objConnection1.Open()
            Dim cmd As OleDbCommand = Nothing

            ' Only three columns are ensured here. GrowthFactorStatus is not added because the
            ' INSERT below does not name it.
            Try
                commandtext = "Alter table [ReRunMST] add column [gRESelFld_ToDis] Memo"
                cmd = New OleDbCommand(commandtext, objConnection1)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception

            End Try
            Try
                commandtext = "Alter table [ReRunMst] add column [gLowerBound] Memo"
                cmd = New OleDbCommand(commandtext, objConnection1)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception

            End Try
            Try
                commandtext = "Alter table [ReRunMst] add column [gUpperBound] Memo"
                cmd = New OleDbCommand(commandtext, objConnection1)
                cmd.ExecuteNonQuery()
                cmd.Cancel()
            Catch ex As Exception

            End Try


            Dim gRESelFld_ToDis1 As String
            gRESelFld_ToDis1 = Nothing
            Try
                For I As Integer = 0 To gRESelFld_ToDis.Count - 1
                    gRESelFld_ToDis1 = gRESelFld_ToDis1 & gRESelFld_ToDis.Item(I).ToString & ","
                Next
                gRESelFld_ToDis1 = gRESelFld_ToDis1.TrimEnd(",")
            Catch ex As Exception

            End Try

            ' Twenty-eight columns in the same positional order as InsertToAuditLog, with
            ' GrowthFactorStatus left out. ActualFunctionName still takes eCAATFamily_FuncName as
            ' the last value.
            commandtext = "INSERT INTO [ReRunMst] ([FilePath],[TblNo]  ,[ReviewNo]  ,[TaskNo],[chkFunc],[typofFunc],[FirstFld],[SecFld],[MinVal],[MaxVal],[IncrVal],[PeriodType],[CondtoDisp],[Actualcond],[RngFrom],[RngTo],[ResultType],[TblName],[ActualTblName],[ActualFuncName],[TaskDate],[GroupBy],[intFld],[gTopSummaryChk],[gRESelFld_ToDis],[gLowerBound],[gUpperBound],[ActualFunctionName])" & _
                        " VALUES ('" & FormatSQLQuote(s) & "','" & FormatSQLQuote(tabname.TrimEnd("$")) & "','" & FormatSQLQuote(split(split.Length - 1)) & "','" & "','" & FormatSQLQuote(GFName) & "','" & FormatSQLQuote(gReGroupBy) & "','" & FormatSQLQuote(ALgReFirstFld) & "','" & FormatSQLQuote(ALgReSecFld) & "','" & FormatSQLQuote(ALgReMinVal) & "','" & FormatSQLQuote(ALgReMaxVal) & "','" & FormatSQLQuote(ALgReIncrVal) & "','" & FormatSQLQuote(ALgRePeriodType) & "','" & FormatSQLQuote(ALgReCondtoDisp) & "','" & FormatSQLQuote(ALgReActualcond) & "','" & FormatSQLQuote(ALgReRngFrom) & "','" & FormatSQLQuote(ALgReRngTo) & "','" & Count & "','" & FormatSQLQuote(tabname.TrimEnd("$")) & "','" & FormatSQLQuote(tabname.TrimEnd("$")) & "','" & FormatSQLQuote(ALgReActualFuncName) & "',now(),'" & FormatSQLQuote(gReGroupBy) & "','" & FormatSQLQuote(gReintFld) & "','" & FormatSQLQuote(gCFTopLastOptions) & "','" & FormatSQLQuote(gRESelFld_ToDis1) & "','" & FormatSQLQuote(ALgLowerBound) & "','" & FormatSQLQuote(AlgUpperBound) & "','" & FormatSQLQuote(eCAATFamily_FuncName) & "')"

            Try
                comm = New OleDbCommand(commandtext, objConnection1)
                comm.ExecuteScalar()
                comm.Cancel()
                objConnection1.Close()
            Catch ex As Exception
                comm.Cancel()
                objConnection1.Close()
            End Try

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted SQL literal: "it's" becomes
    ''' "it''s". Nothing is returned unchanged, and the callers' "&amp;" concatenation turns it into
    ''' an empty literal ''.
    ''' </summary>
    Private Shared Function FormatSQLQuote(p1 As String) As String
        Dim str As String
        str = Nothing
        If p1 IsNot Nothing AndAlso p1.Contains("'") Then
            str = Replace(p1, "'", "''")
        Else
            str = p1
        End If

        Return str
    End Function

    ''' <summary>
    ''' Reads company name and address from the active Organization_Details rows. The name is
    ''' cleared first, so it stays Nothing when no active row exists. The address is not cleared and
    ''' keeps its previous value in that case. With several active rows, the last one read wins.
    ''' Open sits before the Try, so a connection failure reaches the caller, while query errors
    ''' only close the connection.
    ''' </summary>
    Public Shared Sub OrgNameDetails()
        Dim objConnection As OleDbConnection = New OleDbConnection
        Dim objCommand As OleDbCommand = New OleDbCommand
        Dim objReader As OleDbDataReader
        Dim commandtext As String
        objConnection = New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;" & "Jet OLEDB:Database Password=;")
        objConnection.Open()
        Try
            gReOrganizationName = Nothing
            commandtext = "Select [company_name],[address] " & _
                        "From [Organization_Details] where [Active_Status]=True"
            objCommand = New OleDbCommand(commandtext, objConnection)
            objReader = objCommand.ExecuteReader()
            While objReader.Read() = True
                gReOrganizationName = objReader.Item(0).ToString
                gReOrganizationAddress = objReader.Item(1).ToString()
            End While
            objReader.Close()
            objCommand.Cancel()
            objConnection.Close()
        Catch eR As Exception
            objConnection.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Sends the key as param1 and the serial as param2 in a GET request, using the Windows user's
    ''' default credentials for both request and proxy, with a 30-second timeout. The method returns
    ''' True only when the first response line equals "True"; an empty body makes ReadLine return
    ''' Nothing and gives False. There is no Try, so timeouts, network failures and error statuses
    ''' surface as exceptions from GetResponse to the caller.
    ''' </summary>
    Public Shared Function CheckSerialNoOnline(ByVal SerialNo As String, ByVal Digit16Key As String) As Boolean
        Dim params As String = "param1=" & Digit16Key & "&param2=" & SerialNo
        Dim url = "https://activation.example/act/act.aspx?" & params & ""
        Dim httpRequest As HttpWebRequest = WebRequest.Create(url)
        httpRequest.Method = WebRequestMethods.Http.Get
        httpRequest.UseDefaultCredentials = True
        httpRequest.Proxy.Credentials = CredentialCache.DefaultCredentials
        httpRequest.Timeout = 30000

        Dim httpResponse As HttpWebResponse = httpRequest.GetResponse()
        Dim sr As StreamReader = New StreamReader(httpResponse.GetResponseStream())
        Dim Result As String = sr.ReadLine()
        sr.Close()
        If Result = "True" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''Check the current user Tally menu activated or not through application 
    Public Shared Sub CheckTallyActivation(ByVal Digit16Key As String)
        ' The serial is sent as a parameter, and a Nothing key becomes "". Each returned row
        ' overwrites TallyMenu_Activation, so the last row decides. With no rows, the flag keeps
        ' its earlier value, and that earlier value then picks the registry marker below.
        Try
            Dim CRMconnection1 As SqlConnection
            CRMconnection1 = New SqlConnection(CRM_Connection_String)
            CRMconnection1.Open()
            Dim Command2 As SqlCommand
            Dim Reader2 As SqlDataReader
            Dim commandtext2 As String = Nothing
            Dim check_flag As Boolean = False
            commandtext2 = "Select [TallyMenu] from [SerialNoKey_MST] where [Generated_SerialNo]=@SerialKey "
            Command2 = New SqlCommand(commandtext2, CRMconnection1)
            Command2.Parameters.AddWithValue("@SerialKey", If(Digit16Key, ""))
            Reader2 = Command2.ExecuteReader
            While Reader2.Read
                If Reader2.Item(0) = True Then
                    TallyMenu_Activation = True
                Else
                    TallyMenu_Activation = False
                End If
            End While
            Reader2.Close()
            Command2.Cancel()
            CRMconnection1.Close()
            Try
                ' Stores TMAID under the LocalMachine Software subkey as EncryptJustMeBoth_Global
                ' applied to gWinPwd and one of two marker strings chosen by the flag. If the
                ' subkey is missing, OpenSubKey returns Nothing and SetValue throws. A write
                ' refused for lack of rights also throws. Either failure is swallowed and TMAID
                ' stays as it was.
                Dim subKeyName As String = "MicrosoftWave3XL\\Java"
                If TallyMenu_Activation Then
                    Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\" & subKeyName, True)
                    regKey.SetValue("TMAID", EncryptJustMeBoth_Global(gWinPwd, "wincerTallyeCAAT"))
                    regKey.Close()
                Else
                    Dim regKey1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\" & subKeyName, True)
                    regKey1.SetValue("TMAID", EncryptJustMeBoth_Global(gWinPwd, "wincerNoTallyeCAAT"))
                    regKey1.Close()
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Reached when the database lookup fails: the flag is forced to False, the "no menu"
            ' marker is written and the user is shown a connection message. This registry write
            ' has no Try of its own, so a failure here leaves the method as an exception.
            TallyMenu_Activation = False
            Dim subKeyName2 As String = "MicrosoftWave3XL\\Java"
            Dim regKey2 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\" & subKeyName2, True)
            regKey2.SetValue("TMAID", EncryptJustMeBoth_Global(gWinPwd, "wincerNoTallyeCAAT"))
            regKey2.Close()
            MessageBox.Show("Please check your Internet connection Or try Once Again.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    ''' <summary>
    ''' Seeds per-user defaults under a CurrentUser Software subkey. CreateSubKey opens the subkey
    ''' if it already exists or creates it, and returns it writable.
    ''' </summary>
    Public Shared Sub LoadStatistics()
        Try
            Dim regKey As Microsoft.Win32.RegistryKey
            Dim subKeyName5 As String = "MicrosoftWave3XL\\JavaVM"
            Dim softwareKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software", True)
            regKey = softwareKey.CreateSubKey(subKeyName5)
            ' Only the parent Software key is closed here; regKey stays open on its own handle
            ' until the end of the Try.
            softwareKey.Close()
            Dim regvalue1 As String = Nothing
            ' GetValue defaults to "" and "= Nothing" is True for "", so the defaults are written
            ' when gReNAvgPos is missing or empty. Once it holds any text, nothing below runs, and
            ' values already stored are never overwritten. The check rests on this one value
            ' alone: if gReNAvgPos exists but other values are missing, they are not filled in.
            regvalue1 = regKey.GetValue("gReNAvgPos", "")
            If regvalue1 = Nothing Then

                ''Calculate Statistics
                regKey.SetValue("gReNAvgPos", "1")
                regKey.SetValue("gReNAvgNeg", "1")
                regKey.SetValue("gReNSumNeg", "1")
                regKey.SetValue("gReNNegNo", "0")
                regKey.SetValue("gReNPosNo", "0")
                regKey.SetValue("gReNZeroNo", "0")
                regKey.SetValue("gReNNUllNo", "1")
                regKey.SetValue("gReNSumAll", "1")
                regKey.SetValue("gReNTot", "0")
                regKey.SetValue("gReNMinVal", "1")
                regKey.SetValue("gReNMaxVal", "1")
                regKey.SetValue("gReNAbs", "0")
                regKey.SetValue("gReNNetVal", "0")
                regKey.SetValue("gReNRange", "0")
                regKey.SetValue("gReNVari", "0")


                ' Of the twelve gReDPM values, only gReDPM4 and gReDPM10 start as "1"; the other
                ' ten start as "0".
                regKey.SetValue("gReDPM1", "0")
                regKey.SetValue("gReDPM2", "0")
                regKey.SetValue("gReDPM3", "0")
                regKey.SetValue("gReDPM4", "1")
                regKey.SetValue("gReDPM5", "0")
                regKey.SetValue("gReDPM6", "0")
                regKey.SetValue("gReDPM7", "0")
                regKey.SetValue("gReDPM8", "0")
                regKey.SetValue("gReDPM9", "0")
                regKey.SetValue("gReDPM10", "1")
                regKey.SetValue("gReDPM11", "0")
                regKey.SetValue("gReDPM12", "0")
                regKey.SetValue("gReDTot", "1")
                regKey.SetValue("gReDNlNo", "1")
                regKey.SetValue("gReDLatD", "1")
                regKey.SetValue("gReDEarD", "1")

                ''Day of the Week Checkbox
                regKey.SetValue("gReDPW1", "1")
                regKey.SetValue("gReDPW2", "1")
                regKey.SetValue("gReDPW3", "1")
                regKey.SetValue("gReDPW4", "1")
                regKey.SetValue("gReDPW5", "1")
                regKey.SetValue("gReDPW6", "0")
                regKey.SetValue("gReDPW7", "0")

                ''Currency Checkbox
                regKey.SetValue("gReCTot", "1")
                regKey.SetValue("gReCSVal", "1")
                regKey.SetValue("gReCEVal", "1")
                regKey.SetValue("gReCNUllNo", "1")

                ''Set Level Checkbox
                regKey.SetValue("gReCStartA", "0")
                regKey.SetValue("gReCStartB", "0")
                regKey.SetValue("gReCStartC", "0")
                regKey.SetValue("gReCStartD", "0")
                regKey.SetValue("gReCStartE", "0")
                regKey.SetValue("gReCStartF", "0")
                regKey.SetValue("gReCStartG", "0")
                regKey.SetValue("gReCStartH", "0")
                regKey.SetValue("gReCStartI", "0")
                regKey.SetValue("gReCStartJ", "0")
                regKey.SetValue("gReCStartK", "0")
                regKey.SetValue("gReCStartL", "0")
                regKey.SetValue("gReCStartM", "0")
                regKey.SetValue("gReCStartN", "0")
                regKey.SetValue("gReCStartO", "0")
                regKey.SetValue("gReCStartP", "0")
                regKey.SetValue("gReCStartQ", "0")
                regKey.SetValue("gReCStartR", "0")
                regKey.SetValue("gReCStartS", "0")
                regKey.SetValue("gReCStartT", "0")
                regKey.SetValue("gReCStartU", "0")
                regKey.SetValue("gReCStartV", "0")
                regKey.SetValue("gReCStartW", "0")
                regKey.SetValue("gReCStartX", "0")
                regKey.SetValue("gReCStartY", "0")
                regKey.SetValue("gReCStartZ", "0")




            End If
            ' Reached only when every registry call above succeeded. Any exception skips this
            ' Close and is swallowed by the empty Catch.
            regKey.Close()
        Catch ex As Exception

        End Try
    End Sub

End Class
