' Runs the add-in's start-up sequence and holds the helpers that write files and check licence
' state. Start-up creates folders and databases, builds any missing Access databases from the SQL
' scripts shipped beside the add-in, registers right-click menus and then calls
' InitializeAddInAsync. Other helpers write resource bytes, a generated VBA module or a TDL script
' to disk. A registry reader decrypts the WPPS and END values under the current user's key and
' sets the T_CAAT tab's visibility and menu state from the decoded flags. A Task Scheduler check
' reports whether the TCAATSuite_Act task has run recently.
Imports System.IO
Imports System.Management
Imports System.Security
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Microsoft.Office.Tools.Ribbon
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Security.AccessControl
Imports Microsoft.Win32.TaskScheduler

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Declared WithEvents so that Handles clauses can attach handlers to the tray icon's events.
    ''' </summary>
    Private WithEvents notifyIcon As NotifyIcon
    ''' <summary>
    ''' Re-runs the whole start-up sequence each time the binding context changes, so every step it
    ''' calls has to tolerate running more than once; the database builder does this by skipping
    ''' files that already exist.
    ''' </summary>
    Private Sub ThisAddIn_BindingContextChanged(sender As Object, e As EventArgs) Handles Me.BindingContextChanged
        ThisAddIn_Startup()
    End Sub
    ''' <summary>
    ''' Start-up: folders and databases first, then the right-click menus, then the daily licence re-check.
    ''' </summary>
    Private Sub ThisAddIn_Startup() Handles Me.Startup
        Create_Tree_DB_file_And_Create_Folders_in_ProgramDATA()
        Create_Prisarex_Prk_Database_And_Related_Functions_To_Be_Loaded()
        Create_Databases_Shipped_With_The_AddIn()
        Common_RightClick_Function_for_eCAAT_BI_TS()
        InitializeAddInAsync()
    End Sub
    ''' <summary>
    ''' Builds the databases the add-in reads but never creates from the SQL shipped in its AccessData
    ''' folder (one statement per line, "--" lines are comments), each only where it is missing.
    ''' </summary>
    Private Sub Create_Databases_Shipped_With_The_AddIn()
        ' The scripts are found relative to the loaded assembly, so the AccessData folder must be
        ' deployed next to the add-in DLL.
        Dim sqlFolder As String = Path.Combine(Path.GetDirectoryName(GetType(ThisAddIn).Assembly.Location), "AccessData")
        ' Column 0 is the script file and column 1 is the target path appended to pfFolderPath.
        ' One script can seed several targets: Wincer.sql builds both the T_CAAT and the eCAAT
        ' copy.
        Dim databases(,) As String = {{"Wincer.sql", "\WINCER\T_CAAT\Wincer.mdb"}, {"Wincer.sql", "\WINCER\eCAAT\Wincer.mdb"},
                                      {"E2TDB.sql", "\WINCER\T_CAAT\E2TDB.mdb"}, {"E2TDB.sql", "\PRISAREX\T_CAAT\E2TDB.mdb"},
                                      {"TCAAT_Tip_Of_The_Day.sql", "\PRISAREX\T_CAAT\TCAAT_Tip_Of_The_Day.prk"}, {"Prisarex.sql", "\PRISAREX\T_CAAT\Prisarex.prk"}}
        ' GetUpperBound(0) is 5 for these six rows, so i runs from 0 to 5.
        For i As Integer = 0 To databases.GetUpperBound(0)
            Dim dbPath As String = GlobalVariable1.pfFolderPath & databases(i, 1)
            ' An error on one row is swallowed and the loop moves on to the next row, so one bad
            ' script does not stop the other databases from being built.
            Try
                ' An existing file is skipped entirely, so a database that is already there is
                ' never changed by an updated script.
                If File.Exists(dbPath) Then Continue For
                Directory.CreateDirectory(Path.GetDirectoryName(dbPath))
                ' This needs the ACE OLEDB 12.0 provider. The .prk targets are still Access
                ' databases; only the extension differs.
                Dim connString As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & dbPath & ";"
                Dim catalog As New ADOX.Catalog
                ' Catalog.Create writes an empty database file. If a later statement fails, the
                ' file remains, and the existence check makes later runs skip it.
                catalog.Create(connString)
                Using con As New OleDbConnection(connString)
                    con.Open()
                    ' Each line is sent as a separate command, so a statement that spans several
                    ' lines will fail.
                    For Each statement As String In File.ReadAllLines(Path.Combine(sqlFolder, databases(i, 0)))
                        ' Blank lines and lines starting with "--" are skipped. An indented "--"
                        ' line is still executed, because StartsWith is tested on the untrimmed
                        ' text.
                        If statement.Trim = "" OrElse statement.StartsWith("--") Then Continue For
                        Using cmd As New OleDbCommand(statement, con)
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                End Using
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' The object must really be a Byte array, or the cast throws. WriteAllBytes is called with
    ''' append set to True, so calling twice for the same path adds the bytes again instead of
    ''' replacing the file.
    ''' </summary>
    Public Sub SavefromResources(ByVal filepath As String, ByVal file As Object)
        Dim b As Byte() = CType(file, Byte())
        My.Computer.FileSystem.WriteAllBytes(filepath, b, True)
    End Sub
    Public Sub SaveFromResources_AsString(ByVal filepath As String)
        Dim b As String = "Attribute VB_Name = " & Chr(34) & "KbTest" & Chr(34) & " " & Environment.NewLine & _
          "    Public Sub DoKbTest(oSheetToFill As Object) " & Environment.NewLine & _
          "       Dim i As Integer, j As Integer" & Environment.NewLine & _
          "   Dim sMsg As String" & Environment.NewLine & _
          "  For i = 1 To 100" & Environment.NewLine & _
          " For j = 1 To 10" & Environment.NewLine & _
          " " & Environment.NewLine & _
          " sMsg = " & Chr(34) & "Cell(" & Chr(34) & " & Str(i) & " & Chr(34) & "," & Chr(34) & " & Str(j) & " & Chr(34) & ")" & Chr(34) & " " & Environment.NewLine & _
          "  oSheetToFill.Cells(i, j).Value = sMsg " & Environment.NewLine & _
          "  Next j  " & Environment.NewLine & _
          "  Next i " & Environment.NewLine & _
          "  End Sub "

        ' WriteAllText creates or truncates the file, and each later call appends one line. The
        ' generated macro runs from row 2 to EndRow, leaving row 1 untouched.
        File.WriteAllText(filepath, "Attribute VB_Name = " & Chr(34) & "PANTest" & Chr(34) & " " & Environment.NewLine)
        File.AppendAllText(filepath, "Public Sub DoPANTest(oSheetToFill As Object, Col As Integer, EndRow As Integer, InsertCol As Integer,PANFormat As String)" & Environment.NewLine)
        File.AppendAllText(filepath, "   Dim i As Integer, j As Integer" & Environment.NewLine)
        File.AppendAllText(filepath, "   Dim sMsg As String" & Environment.NewLine)
        File.AppendAllText(filepath, "   Dim pan As String" & Environment.NewLine)
        File.AppendAllText(filepath, "    For i = 2 To EndRow" & Environment.NewLine)
        File.AppendAllText(filepath, "      If IsEmpty(oSheetToFill.Cells(i, Col).Value) Then" & Environment.NewLine)
        File.AppendAllText(filepath, "         oSheetToFill.Cells(i, InsertCol).Value = " & Chr(34) & Environment.NewLine)
        File.AppendAllText(filepath, "      Else" & Environment.NewLine)
        File.AppendAllText(filepath, "          pan = oSheetToFill.Cells(i, Col).Value " & Environment.NewLine)
        ' The VBA Like result is a Boolean held in a String, so the sheet receives the text True
        ' or False.
        File.AppendAllText(filepath, "          sMsg = pan Like PANFormat " & Environment.NewLine)
        File.AppendAllText(filepath, "          oSheetToFill.Cells(i, InsertCol).Value = sMsg " & Environment.NewLine)
        File.AppendAllText(filepath, "      End If" & Environment.NewLine)
        File.AppendAllText(filepath, "    Next i " & Environment.NewLine)
        File.AppendAllText(filepath, "End Sub ")
    End Sub
    Public Sub SaveFromResources_TallyTDLStartUp(ByVal filepath As String)

        ' WriteAllText truncates the file first, so every call produces a fresh TDL file. The
        ' following calls append the variable, event, function and formula sections in order.
        File.WriteAllText(filepath, ";; Run command to execute the TE9 exe with TDL along with the username and password parameters." + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, ";; " + Chr(34) + "C:\Program Files\Tally.ERP9V\tally.exe" + Chr(34) + " /NOINILOAD /LOAD:10022 " + Chr(34) + "/TDL:D:\Test\CMPAutoLoad.TXT" + Chr(34) + " /SETVAR:SVVarUN:a /SETVAR:SVVarPass:a" + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, ";; Sri Ganeshji : Sri Balaji : Sri Pitreshwarji : Sri Durgaji : Sri Venkateshwara" + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, "[System: Variable]" + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "Variable" + vbTab + ": SVVarUn" + vbTab + ": String" + vbTab + ": " + Chr(34) + Chr(34) + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "Variable" + vbTab + ": SVVarPass" + vbTab + ": String" + vbTab + ": " + Chr(34) + Chr(34) + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, "[System: Event]" + Environment.NewLine + Environment.NewLine)
        ' At system start the script starts timer "User and Password" with interval 2. When that
        ' timer fires, it calls the function that keys in the stored values.
        File.AppendAllText(filepath, vbTab + "Start Timer UNPW" + vbTab + ": System Start " + vbTab + ": TRUE " + vbTab + ": START TIMER" + vbTab + ": User and Password" + vbTab + ": 2" + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "User and Password" + vbTab + ": TIMER" + vbTab + vbTab + vbTab + ": TRUE " + vbTab + ": CALL" + vbTab + vbTab + vbTab + ": Enter UserName and Password" + Environment.NewLine + Environment.NewLine)

        File.AppendAllText(filepath, "[Function: Enter UserName and Password]" + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, " " + vbTab + "00" + vbTab + ": TRIGGER KEY" + vbTab + ": @@UserNameTrigger" + Environment.NewLine)
        ' Trace for a one-letter value "a": UserNameTrigger sends "a" plus "a", which is "aa", and
        ' the Backspace on step 20 removes one character, leaving "a".
        File.AppendAllText(filepath, vbTab + "10" + vbTab + ": IF" + vbTab + ": @@IsUserNameStrLen1" + vbTab + ";; Work Around for maintaining case as entered if single letter User name" + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "20" + vbTab + ": " + vbTab + "TRIGGER KEY" + vbTab + ": Backspace" + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "30" + vbTab + ": ENDIF" + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "40" + vbTab + ": TRIGGER KEY" + vbTab + ": ENTER" + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "50" + vbTab + ": TRIGGER KEY" + vbTab + ": @@PassTrigger" + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "60" + vbTab + ": IF" + vbTab + ": @@IsPassStrLen1" + vbTab + vbTab + ";; Work Around for maintaining case as entered if single letter password" + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "70" + vbTab + ":" + vbTab + "TRIGGER KEY" + vbTab + ": Backspace" + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "80" + vbTab + ": ENDIF" + Environment.NewLine + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "85" + vbTab + ": TRIGGER KEY" + vbTab + ": ENTER" + Environment.NewLine)
        ' Stopping the timer makes the key sequence run only once per start.
        File.AppendAllText(filepath, vbTab + "90" + vbTab + ": STOP TIMER" + vbTab + ": User and Password" + Environment.NewLine + Environment.NewLine)

        File.AppendAllText(filepath, "[System: Formula]" + Environment.NewLine + Environment.NewLine)
        ' Both formulas compare the string length of the variable with 1 and feed the IF steps and
        ' the trigger formulas below.
        File.AppendAllText(filepath, vbTab + "IsUserNameStrLen1" + vbTab + ": $$StringLength:##SVVarUn = 1" + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "IsPassStrLen1" + vbTab + vbTab + ": $$StringLength:##SVVarPass = 1" + Environment.NewLine + Environment.NewLine)

        File.AppendAllText(filepath, vbTab + "UserNameTrigger" + vbTab + vbTab + ": if @@IsUserNameStrLen1 then ##SVVarUn + " + Chr(34) + "a" + Chr(34) + " else ##SVVarUn" + Environment.NewLine)
        File.AppendAllText(filepath, vbTab + "PassTrigger" + vbTab + vbTab + vbTab + ": if @@IsPassStrLen1 then ##SVVarPass + " + Chr(34) + "a" + Chr(34) + " else ##SVVarPass" + Environment.NewLine + Environment.NewLine)

        File.AppendAllText(filepath, ";; End-of-File")

    End Sub
    ''' <summary>
    ''' WPPS and END default to 0 when absent. "0" means unlicensed: the tab stays visible with
    ''' groups hidden and menus disabled. Otherwise each value is decrypted with gWinPwd, the text
    ''' after the first "@" is split on commas, and the resulting flags drive the tab.
    ''' </summary>
    Private Sub Read_from_registry_WPPS_Currentuser()
        Dim WinKey As Microsoft.Win32.RegistryKey
        Try
            Dim value_wpps, value_end_dt As String
            value_wpps = Nothing
            value_end_dt = Nothing
            ' This builds the same path string that Get_Scheduled_Task_from_Task_Scheduler opens.
            Dim keyName As String = "Software\TCAAT_Suite\" + "\Java"
            ' If the key is missing, OpenSubKey returns Nothing. GetValue then throws and sets
            ' WPPS to "0", and the later WinKey.Close throws into the outer handler, which shows
            ' the tab with groups hidden and menus disabled.
            WinKey = Registry.CurrentUser.OpenSubKey(keyName, True)
            Try
                value_wpps = WinKey.GetValue("WPPS", 0)
                value_end_dt = WinKey.GetValue("END", 0)
            Catch ex As Exception
                value_wpps = "0"
            End Try
            Try
                ' When END is missing it is seeded with the WPPS value, so both values then decode
                ' to the same flags.
                If value_end_dt = 0 Then
                    WinKey.SetValue("END", value_wpps)
                    value_end_dt = WinKey.GetValue("END")
                End If
            Catch ex As Exception
            End Try
            WinKey.Close()
            If value_wpps = "0" Then
                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                Hide_TCAAT_Groups()
                Disable_TCAAT_Menus_on_No_License()
                Try
                    Dim newRibbon As New Ribbon1
                    newRibbon.Btn_WinCAAT_Cust_Tabs.Visible = False
                Catch ex As Exception

                End Try
                Exit Sub
            Else
                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                unHide_TCAAT_Groups()
                Enable_TCAAT_Menus_on_No_License()
            End If
            value_wpps = DecryprJustMeBoth_Global(gWinPwd, value_wpps)
            ' The decrypted text must contain "@", or sValue(1) throws into the outer handler.
            Dim sValue() As String = value_wpps.Split("@")
            value_wpps = sValue(1).ToString
            Dim sHasKey() As String = value_wpps.Split(",")
            Try
                ' And, not AndAlso, evaluates all four CBool calls. Example:
                ' "x@False,False,False,False,True" hides the tab, while the same text with False
                ' as the fifth flag shows it. Any flag that is not Boolean text lands in the
                ' handler, which shows the tab with groups hidden.
                If Not CBool(sHasKey(0)) And Not CBool(sHasKey(1)) And Not CBool(sHasKey(2)) And Not CBool(sHasKey(3)) Then
                    Globals.Ribbons.Ribbon1.T_CAAT.Visible = False
                    Hide_TCAAT_Groups()
                    Disable_TCAAT_Menus_on_No_License()
                    Try
                        If Not CBool(sHasKey(4)) Then
                            Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                        Else
                            Globals.Ribbons.Ribbon1.T_CAAT.Visible = False
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Catch ex As Exception
                Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                Hide_TCAAT_Groups()
                Disable_TCAAT_Menus_on_No_License()
            End Try
            Dim sHasKeyEND() As String = Nothing
            Dim sValueEND() As String = Nothing
            Try
                ' END is decoded the same way as WPPS. If decoding fails, sHasKeyEND stays Nothing
                ' and the indexing at the next If throws into the outer handler.
                value_end_dt = DecryprJustMeBoth_Global(gWinPwd, value_end_dt)
                sValueEND = value_end_dt.Split("@")
                value_end_dt = sValueEND(1).ToString
                sHasKeyEND = value_end_dt.Split(",")
                If sHasKeyEND.Length > 0 Then
                End If
            Catch ex As Exception
            End Try
            ' The flag strings are converted implicitly to Boolean. The menus are enabled only
            ' when the first WPPS flag and the first END flag are both true.
            If sHasKey(0) Then
                If sHasKeyEND(0) Then
                    Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
                    Enable_TCAAT_Menus_on_No_License()
                End If
            Else
                Globals.Ribbons.Ribbon1.T_CAAT.Visible = False
                Disable_TCAAT_Menus_on_No_License()
            End If
            Try
                ' If all four END flags are false, the tab is hidden and menus are disabled,
                ' overriding any enabling done just above.
                If Not CBool(sHasKeyEND(0)) And Not CBool(sHasKeyEND(1)) And Not CBool(sHasKeyEND(2)) And Not CBool(sHasKeyEND(3)) Then
                    Globals.Ribbons.Ribbon1.T_CAAT.Visible = False
                    Hide_TCAAT_Groups()
                    Disable_TCAAT_Menus_on_No_License()
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
            Globals.Ribbons.Ribbon1.T_CAAT.Visible = True
            Hide_TCAAT_Groups()
            Disable_TCAAT_Menus_on_No_License()
        End Try
    End Sub
    ''' <summary>
    ''' A licence key with UType decrypted to 1 returns False immediately. A missing key, UType 0,
    ''' any other value, or a failed comparison all go on to the task check.
    ''' </summary>
    Private Function Get_Scheduled_Task_from_Task_Scheduler(scheduled_TaskName As String) As Boolean
        Try
            Dim sKeyParam As String = Nothing
            Dim keyName_parm As String = "TCAAT_Suite\\Java"
            Dim WinKey_param As Microsoft.Win32.RegistryKey
            WinKey_param = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" + keyName_parm, True)
            If WinKey_param Is Nothing Then
            Else
                sKeyParam = WinKey_param.GetValue("UType")
                sKeyParam = DecryprJustMeBoth_Global(gWinPwd, sKeyParam)
                ' The decrypted text is compared numerically with 0, so non-numeric text throws.
                ' That exception is swallowed and the task check still runs.
                If sKeyParam = 0 Then  ' standalone
                Else ' server key is setup
                    If sKeyParam = 1 Then  ' Client access key is setup
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Try
            Dim nDays As Integer
            Dim cnt_ As Integer
            Using ts As New TaskService()
                Dim oldTask As Task = ts.GetTask(scheduled_TaskName)
                If Not oldTask Is Nothing Then   ' if Task exists then 
                    ' The name is compared case-insensitively, and any task other than
                    ' TCAATSuite_Act returns False whatever name was passed in.
                    If LCase(oldTask.Name.ToString) = LCase("TCAATSuite_Act") Then
                        If oldTask.Enabled Then
                            ' DateDiff counts calendar days: a last run three days ago gives 3 and
                            ' passes, while four days ago returns False.
                            nDays = DateDiff(DateInterval.Day, oldTask.LastRunTime.Date, Now.Date)  ' find task last execution length in days
                            If Not nDays > 3 Then
                                ' Of the in-range cases, a last run today continues only when
                                ' NumberOfMissedRuns is zero; a nonzero count converts to True and
                                ' returns False. A last run before today returns False.
                                If oldTask.LastRunTime.Date = Now.Date And oldTask.NextRunTime.Date = Now.Date Then
                                    If oldTask.NumberOfMissedRuns Then
                                        Return False
                                    End If
                                Else
                                    If oldTask.LastRunTime.Date = Now.Date And oldTask.NextRunTime.Date <> Now.Date Then
                                        If oldTask.NumberOfMissedRuns Then
                                            Return False
                                        End If
                                    Else
                                        Return False
                                    End If
                                End If
                            Else
                                Return False
                            End If
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
                ' Reached only when the task is enabled, last ran today and has no missed runs. An
                ' exception ends the function without a Return, which yields the default False.
                Return True
            End Using
        Catch ex As Exception

        End Try
    End Function
End Class
