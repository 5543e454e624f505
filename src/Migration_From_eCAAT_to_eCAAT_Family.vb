' Captures the local machine's hardware identifiers and compares them with the active licence
' record in a SQL table, rewriting that record when the machine only partly matches. It also
' converts stored or current dates into DateTime values under different date cultures, decodes
' enabled-module flags from the current user's registry into a shared list, and checks
' administrator rights and installed files. Get_System_requirements must run before
' Check_For_Matching_Mac_Processor_Motherboard_Volume_Serial, because the comparison reads the
' shared Migration_System_* fields, which are Nothing until then. The two registry readers share
' modules_available_for_making_active_Tabs, so its contents reflect only the most recent call.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Security.Principal
Imports T_CAAT.GlobalVariable1
Public Class Migration_From_eCAAT_to_eCAAT_Family

    Private Shared Migration_Java_Registry_Available As Boolean = False
    Private Shared Migration_Java_e_Registry_Available As Boolean = False
    Private Shared Migration_Java_T_Registry_Available As Boolean = False
    Private Shared Migration_Java_CE_Registry_Available As Boolean = False
    Private Shared Migration_Java_IB_Registry_Available As Boolean = False
    Private Shared Migration_Java_ST_Registry_Available As Boolean = False

    ''' <summary>
    ''' These hold the current machine's identifiers, filled by Get_System_requirements and compared
    ''' with stored columns by the matching routine.
    ''' </summary>
    Private Shared Migration_System_Mother_Board As String = Nothing
    Private Shared Migration_System_Processor_ID As String = Nothing
    Private Shared Migration_System_VolumeSerial As String = Nothing
    Private Shared Migration_System_MAC_Address As String = Nothing
    Private Shared Migration_Primary_Key_SC_No As String = Nothing
    Private Shared Migration_Cust_ID As String = Nothing


    ''' <summary>
    ''' Both registry readers clear and refill this list with module names, one per "True" flag in
    ''' the decoded WPPS value.
    ''' </summary>
    Public Shared modules_available_for_making_active_Tabs As New ArrayList
    Public Shared temp_Latest_updates_table As New DataTable


    ''' <summary>
    ''' Each identifier is read in its own Try, so one failing hardware query does not stop the
    ''' others. A failure stores a single space instead of Nothing. Only the MAC address and
    ''' motherboard ID are trimmed, so the processor and volume values are compared exactly as
    ''' returned.
    ''' </summary>
    Private Shared Sub Get_System_requirements()
        Try
            Migration_System_MAC_Address = cHardware.GetMACAddress.Trim.ToString
        Catch ex As Exception
            Migration_System_MAC_Address = " "
        End Try
        Try
            Migration_System_Mother_Board = cHardware.GetMotherBoardID.Trim.ToString
        Catch ex As Exception
            Migration_System_Mother_Board = " "
        End Try
        Try
            Migration_System_Processor_ID = cHardware.GetProcessorId.ToString
        Catch ex As Exception
            Migration_System_Processor_ID = " "
        End Try
        Try
            Migration_System_VolumeSerial = cHardware.GetVolumeSerial("C").ToString
        Catch ex As Exception
            Migration_System_VolumeSerial = " "
        End Try
    End Sub


    ''' <summary>
    ''' Loads the active, unsurrendered record for the key and counts how many of four hardware
    ''' identifiers equal the current machine's. When exactly three match, the stored identifiers
    ''' are replaced with the current ones. The footprint and machine name are then rewritten unless
    ''' both footprint checks pass. Every failure is swallowed, so the caller sees no result or
    ''' error.
    ''' </summary>
    Private Shared Sub Check_For_Matching_Mac_Processor_Motherboard_Volume_Serial(ByVal TableName As String, ByVal _16_Digit_Key As String)
        Dim Stored_Mother_Board As String = Nothing
        Dim Stored_Processor_ID As String = Nothing
        Dim Stored_MAC_Address As String = Nothing
        Dim Stored_Volume_Serial As String = Nothing
        ' flag_similar_system ranges from 0 to 4, one point for each identifier that matches.
        Dim flag_similar_system As Integer = 0
        Dim flag_foot_print As Integer = 0
        Dim Stored_Foot_print As String = Nothing
        Dim Stored_Activation_Code As String = Nothing
        Dim Current_System_Configuration As String = Nothing
        Try
            ' Gives the bitness label that is appended to the new footprint string at the
            ' footprint step.
            If Environment.Is64BitOperatingSystem = True Then
                Current_System_Configuration = "64 Bit"
            Else
                Current_System_Configuration = "32 Bit"
            End If
        Catch ex As Exception

        End Try
        Try
            Dim Retrieve_system_info_column_list As String = Nothing
            ' TableName is concatenated into the SQL text, while the key is passed as a parameter.
            ' A Nothing key is sent as an empty string.
            Retrieve_system_info_column_list = "Select [Mother_Board],[Processor_ID],[MAC_Address],[Volume_Serial],[Foot_print],[Activation_Code] from " & TableName & " where Generated_SerialNo = @Generated_SerialNo and [Activation_Status] = 1 and Surrender_Status = 0 "


            Using cnn As New SqlConnection(CRM_Connection_String)
                cnn.Open()
                Using IDCmd As New SqlCommand(Retrieve_system_info_column_list, cnn)
                    IDCmd.Parameters.AddWithValue("@Generated_SerialNo", If(_16_Digit_Key, String.Empty))
                    Dim reader As SqlDataReader = IDCmd.ExecuteReader
                    ' If several rows qualify, the last row read wins. If none qualify, every
                    ' Stored_* variable stays Nothing.
                    While (reader.Read())
                        Stored_Mother_Board = reader.Item(0).ToString
                        Stored_Processor_ID = reader.Item(1).ToString
                        Stored_MAC_Address = reader.Item(2).ToString
                        Stored_Volume_Serial = reader.Item(3).ToString
                        Stored_Foot_print = reader.Item(4).ToString
                        Stored_Activation_Code = reader.Item(5).ToString
                    End While
                    reader.Close()
                End Using
                ' The VB = operator treats Nothing as an empty string. With no row read, an
                ' identifier therefore counts as a match only if the current value is also empty.
                If Stored_Mother_Board = Migration_System_Mother_Board Then
                    flag_similar_system = flag_similar_system + 1
                End If
                If Stored_Processor_ID = Migration_System_Processor_ID Then
                    flag_similar_system = flag_similar_system + 1
                End If
                If Stored_MAC_Address = Migration_System_MAC_Address Then
                    flag_similar_system = flag_similar_system + 1
                End If
                If Stored_Volume_Serial = Migration_System_VolumeSerial Then
                    flag_similar_system = flag_similar_system + 1
                End If

                ' This condition holds only for exactly three matches. For example, if the
                ' motherboard, processor and MAC match but the volume serial differs, all four
                ' columns are overwritten. Four matches need no change, and two or fewer leave the
                ' record untouched.
                If flag_similar_system > 2 And flag_similar_system < 4 Then
                    Retrieve_system_info_column_list = Nothing
                    ' Values are embedded with their single quotes doubled, which produces one
                    ' self-contained statement. The same text is then sent to the alternate server
                    ' helper.
                    Retrieve_system_info_column_list = "Update " & TableName & " set [Mother_Board] =  '" & Replace(Migration_System_Mother_Board, "'", "''") & "',[Processor_ID] = '" & Replace(Migration_System_Processor_ID, "'", "''") & "',[MAC_Address] = '" & Replace(Migration_System_MAC_Address, "'", "''") & "',[Volume_Serial] = '" & Replace(Migration_System_VolumeSerial, "'", "''") & "'  where  [Generated_SerialNo] = '" & Replace(_16_Digit_Key, "'", "''") & "'"

                    Using IDCmd As New SqlCommand(Retrieve_system_info_column_list, cnn)
                        IDCmd.ExecuteNonQuery()
                    End Using
                    Try
                        ' Errors from the mirrored write are swallowed, so the local update stands
                        ' even if the second database is not updated.
                        Alternate_Server_Connections.Insert_Update_Delete_Query_for_Azure_Database(Retrieve_system_info_column_list, TableName, False)
                    Catch ex As Exception

                    End Try

                End If
                'Foot print Logic
                Try
                    ' The Activation_Code column holds a machine name, because the footprint
                    ' update below writes System.Environment.MachineName into it.
                    If Stored_Activation_Code = System.Environment.MachineName Then
                        flag_foot_print = flag_foot_print + 1
                    End If
                    ' The record scores here if its footprint mentions either bitness, not
                    ' necessarily the current one. If no row was read, Stored_Foot_print is
                    ' Nothing, Contains throws, and the surrounding Try skips the footprint
                    ' update.
                    If Stored_Foot_print.Contains("64 Bit") Then
                        flag_foot_print = flag_foot_print + 1
                    ElseIf Stored_Foot_print.Contains("32 Bit") Then
                        flag_foot_print = flag_foot_print + 1
                    End If
                    ' The new footprint takes the form "<OS full name>:64 Bit" or "<OS full
                    ' name>:32 Bit".
                    Stored_Foot_print = My.Computer.Info.OSFullName & ":" & Current_System_Configuration
                    ' The update runs when the score is 0 or 1, meaning the machine name differs
                    ' or the stored footprint lacks both bitness labels. For example, a matching
                    ' name plus a stored "32 Bit" scores 2 and causes no update, even on a 64-bit
                    ' machine.
                    If flag_foot_print >= 0 And flag_foot_print < 2 Then
                        Retrieve_system_info_column_list = Nothing
                        Retrieve_system_info_column_list = "Update " & TableName & " set [Foot_Print] =  '" & Replace(Stored_Foot_print, "'", "''") & "',[Activation_code] = '" & System.Environment.MachineName & "'  where  [Generated_SerialNo] = '" & Replace(_16_Digit_Key, "'", "''") & "'"

                        Using IDCmd As New SqlCommand(Retrieve_system_info_column_list, cnn)
                            IDCmd.ExecuteNonQuery()
                        End Using
                        Try
                            Alternate_Server_Connections.Insert_Update_Delete_Query_for_Azure_Database(Retrieve_system_info_column_list, TableName, False)
                        Catch ex As Exception

                        End Try
                    End If
                Catch ex As Exception

                End Try
                'End Foot print Logic
                cnn.Close()
            End Using
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' With type 1, parses a stored eight-digit ddMMyyyy string. For example, "25122024~" becomes
    ''' day 25, month 12, year 2024, which is tried as "12/25/2024". With type 2, builds today's
    ''' date the same way. Any other type, or a failed parse whose short date pattern lacks "MMM",
    ''' returns DateTime's default value.
    ''' </summary>
    Public Shared Function Offline_Check_For_Date_format_License_Expiry(ByVal Lang_Stored_Date As String, ByVal type As Integer) As DateTime
        Dim Formatt As String = CultureInfo.CurrentUICulture.DateTimeFormat.ShortDatePattern
        Dim date_compare As DateTime
        If type = 1 Then
            ' Only trailing '~' characters are removed. A string shorter than eight characters
            ' makes Substring throw outside any Try, so the exception reaches the caller.
            Lang_Stored_Date = Lang_Stored_Date.TrimEnd(New Char() {"~"c})
            Dim From_current_day As String = Lang_Stored_Date.Substring(0, 2)
            Dim From_current_Month As String = Lang_Stored_Date.Substring(2, 2)
            Dim From_current_year As String = Lang_Stored_Date.Substring(4, 4)
            Dim stcDate As CurrentDate
            stcDate.Day = From_current_day
            stcDate.Month = From_current_Month
            stcDate.Year = From_current_year
            Try
                ' CDate parses using the current culture. For example, "12/25/2024" fails under a
                ' day-first culture, because 25 is read as the month, and control moves to the
                ' Catch.
                date_compare = CDate(stcDate.Month & "/" & stcDate.Day & "/" & stcDate.Year)
            Catch ex As Exception
                Dim temp As String = Nothing
                If Formatt.Contains("MMM") Then
                    ' The parts are reordered to follow the first letter of the culture's short
                    ' date pattern: M for month first, d for day first, y for year first.
                    If (Formatt.Substring(0, 1) = "M") Then
                        temp = stcDate.Month & "/" & stcDate.Day & "/" & stcDate.Year
                    ElseIf (Formatt.Substring(0, 1) = "d") Then
                        temp = stcDate.Day & "/" & stcDate.Month & "/" & stcDate.Year
                    ElseIf (Formatt.Substring(0, 1) = "y") Then
                        temp = stcDate.Year & "/" & stcDate.Month & "/" & stcDate.Day
                    End If
                    ' If the pattern starts with another letter, temp stays Nothing and
                    ' DateTime.Parse throws from inside the Catch, so the exception propagates to
                    ' the caller. Otherwise the date is parsed, formatted with the culture's
                    ' pattern and parsed again.
                    Dim date_parse As DateTime = DateTime.Parse(temp)
                    date_compare = CDate(date_parse.ToString(Formatt))
                End If
            End Try
        ElseIf type = 2 Then
            Dim stcDate_current As CurrentDate
            ' The parts are not zero-padded, so 5 March gives a Month of "3" and a Day of "5".
            stcDate_current.Day = CStr(Now.Date.Day)
            stcDate_current.Month = CStr(Now.Date.Month)
            stcDate_current.Year = CStr(Now.Date.Year)
            Try
                date_compare = CDate(stcDate_current.Month & "/" & stcDate_current.Day & "/" & stcDate_current.Year)
            Catch ex As Exception
                Dim temp As String = Nothing
                If Formatt.Contains("MMM") Then
                    If (Formatt.Substring(0, 1) = "M") Then
                        temp = stcDate_current.Month & "/" & stcDate_current.Day & "/" & stcDate_current.Year
                    ElseIf (Formatt.Substring(0, 1) = "d") Then
                        temp = stcDate_current.Day & "/" & stcDate_current.Month & "/" & stcDate_current.Year
                    ElseIf (Formatt.Substring(0, 1) = "y") Then
                        temp = stcDate_current.Year & "/" & stcDate_current.Month & "/" & stcDate_current.Day
                    End If

                    Dim date_parse As DateTime = DateTime.Parse(temp)
                    date_compare = CDate(date_parse.ToString(Formatt))
                End If
            End Try
        End If
        Return date_compare
    End Function

    ''' <summary>
    ''' Creates a Frm_Addin_Validation instance only to call its current-date routine, and returns
    ''' that routine's result unchanged.
    ''' </summary>
    Public Shared Function Offline_Check_For_Date_format_License_CurrentDate() As DateTime
        Dim date_compare As DateTime
        Dim Temp_form_object As New Frm_Addin_Validation
        date_compare = Temp_form_object.CurrentDate_Offline_Check_For_Date_format_License()

        Return date_compare
    End Function

    ''' <summary>
    ''' This one-argument overload uses the form's expiry routine, unlike the two-argument overload
    ''' above, which works on ddMMyyyy text.
    ''' </summary>
    Public Shared Function Offline_Check_For_Date_format_License_Expiry(ByVal Lang_Stored_Date As String) As DateTime
        Dim date_compare As DateTime
        Dim Temp_form_object As New Frm_Addin_Validation
        date_compare = Temp_form_object.Expiry_Offline_Check_For_Date_format_License(Lang_Stored_Date)
        Return date_compare
    End Function
    ''' <summary>
    ''' Returns True only when the network is available, at least one module flag decodes to "True",
    ''' and the reminder date plus its day offset is today or earlier. Any exception returns False.
    ''' </summary>
    Public Shared Function New_Logic_for_Verification_of_Updates_from_registry_Based_on_User_Reminder_Status() As Boolean
        If My.Computer.Network.IsAvailable = True Then
            Try
                Dim WPPS_Registry_Value As String = Nothing
                Dim UPDS_Registry_Value As String = Nothing
                ' If the key is missing, OpenSubKey returns Nothing. GetValue then throws and is
                ' caught, but key.Close also throws, so the outer Catch returns False.
                Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\WinCAAT\\" & "Java", True)

                Try
                    WPPS_Registry_Value = CStr(key.GetValue("WPPS", 0))
                    UPDS_Registry_Value = CStr(key.GetValue("UPDS", 0))
                Catch ex As Exception
                    WPPS_Registry_Value = "0"
                    UPDS_Registry_Value = "0"
                End Try
                key.Close()
                ' Because the list is cleared before any early exit, every False returned after
                ' this point leaves it empty.
                modules_available_for_making_active_Tabs.Clear()
                WPPS_Registry_Value = DecryprJustMeBoth_Global(gWinPwd, WPPS_Registry_Value)
                ' The decrypted value must contain an '@', and the text after it is the
                ' comma-separated flag list. Without an '@', index 1 is out of range and the
                ' method returns False.
                Dim Registry_value_string_get() As String = WPPS_Registry_Value.Split("@"c)
                WPPS_Registry_Value = Registry_value_string_get(1).ToString
                Dim string_split() As String = WPPS_Registry_Value.Split(","c)
                ' If all six flags are False, the method returns False without checking the
                ' reminder date.
                If WPPS_Registry_Value = "False,False,False,False,False,False" Then
                    Return False
                End If
                Try
                    ' UPDS is decrypted twice: once for the date conversion, and once to split on
                    ' '~' and read field 1 as a day count. For example, a stored date of the 10th
                    ' with "~7" gives a reminder date of the 17th.
                    Dim Temp_date As String = GlobalVariable1.DecryprJustMeBoth_Global(gWinPwd, UPDS_Registry_Value).ToString
                    Dim temp As DateTime = Offline_Check_For_Date_format_License_Expiry(Temp_date)

                    Dim UDSdate_compare As DateTime = temp
                    UPDS_Registry_Value = GlobalVariable1.DecryprJustMeBoth_Global(gWinPwd, UPDS_Registry_Value)
                    Dim Stored_Addin_Validation_detail_string() As String = UPDS_Registry_Value.Split("~"c)
                    UDSdate_compare = UDSdate_compare.AddDays(CDbl(Stored_Addin_Validation_detail_string(1)))
                    Dim difference As Integer


                    Dim Current_Date As DateTime
                    Try
                        Current_Date = Offline_Check_For_Date_format_License_CurrentDate()

                    Catch ex As Exception
                        ' This fallback uses today's date directly, whatever the current
                        ' culture.
                        Current_Date = Now.Date
                    End Try


                    ' difference is the current date minus the reminder date, in days. Continuing
                    ' the example, today being the 15th gives -2 and returns False, while the 17th
                    ' gives 0 and the method continues.
                    difference = CInt(DateDiff(DateInterval.Day, UDSdate_compare.Date, Current_Date.Date))
                    If difference < 0 Then
                        Return False
                    End If
                    If WPPS_Registry_Value <> "False,False,False,False,False,False" Then
                        ' Flag positions map in a fixed order to the names eCAAT, TCAAT, eC
                        ' Template, eCAAT BI and eCAAT TS. Each flag must equal "True" exactly, so
                        ' "true" adds nothing.
                        If string_split(0) = "True" Then
                            modules_available_for_making_active_Tabs.Add("eCAAT")

                        End If
                        If string_split(1) = "True" Then
                            modules_available_for_making_active_Tabs.Add("TCAAT")

                        End If
                        If string_split(2) = "True" Then
                            modules_available_for_making_active_Tabs.Add("eC Template")


                        End If
                        If string_split(3) = "True" Then
                            modules_available_for_making_active_Tabs.Add("eCAAT BI")

                        End If
                        If string_split(4) = "True" Then
                            modules_available_for_making_active_Tabs.Add("eCAAT TS")

                        End If
                        Try
                            ' The sixth flag, TC Template, is optional, so a five-flag string is
                            ' still accepted.
                            If string_split.Length > 5 Then
                                If string_split(5) = "True" Then
                                    modules_available_for_making_active_Tabs.Add("TC Template")

                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                    ' A flag string that is not all False but contains no exact "True" still ends
                    ' here with an empty list and returns False.
                    If modules_available_for_making_active_Tabs.Count > 0 Then
                        Return True
                    Else
                        Return False
                    End If

                Catch ex As Exception
                    Return False
                End Try

            Catch ex As Exception
                Return False
            End Try
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns whether the current Windows identity is in the built-in Administrators role. Under
    ''' UAC, an unelevated process reports False even for an administrator account.
    ''' </summary>
    Public Shared Function Check_for_admin_rights_for_Logged_In_user() As Boolean
        Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim principal As WindowsPrincipal = New WindowsPrincipal(identity)
        Dim hasAdministrativeRight As Boolean = principal.IsInRole(WindowsBuiltInRole.Administrator)
        If hasAdministrativeRight = True Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Returns True only if all three files exist at fixed paths under C:\ProgramData. The counter
    ''' must reach exactly 3.
    ''' </summary>
    Public Shared Function Check_for_WinCAAT_exe_files_and_Dlls() As Boolean
        Dim File_check_counter As Integer = 0
        If File.Exists("C:\ProgramData\PRISAREX\T_CAAT\T-CAAT Suite.exe") Then
            File_check_counter = File_check_counter + 1
        End If
        If File.Exists("C:\ProgramData\PRISAREX\T_CAAT\PRISAREX_PF.dll") Then
            File_check_counter = File_check_counter + 1
        End If
        If File.Exists("C:\ProgramData\PRISAREX\T_CAAT\PRISAREX_Tab.CustomTabControl.dll") Then
            File_check_counter = File_check_counter + 1
        End If
        If File_check_counter = 3 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Repeats the WPPS decoding above, but skips the reminder-date check and the all-False
    ''' shortcut. Its only output is the shared module list.
    ''' </summary>
    Public Shared Sub Check_for_Updates_with_reference_with_Help()

        If My.Computer.Network.IsAvailable = True Then
            Try
                Dim WPPS_Registry_Value As String = Nothing

                Dim key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\WinCAAT\\" & "Java", True)

                Try
                    WPPS_Registry_Value = CStr(key.GetValue("WPPS", 0))
                Catch ex As Exception
                    WPPS_Registry_Value = "0"
                End Try

                key.Close()
                WPPS_Registry_Value = DecryprJustMeBoth_Global(gWinPwd, WPPS_Registry_Value)
                Dim Registry_value_string_get() As String = WPPS_Registry_Value.Split("@"c)
                WPPS_Registry_Value = Registry_value_string_get(1).ToString
                Dim string_split() As String = WPPS_Registry_Value.Split(","c)
                ' The list is cleared only after decoding succeeds. A missing key, an undecodable
                ' value or a value without '@' throws earlier, and that exception is swallowed, so
                ' the list from the previous call remains.
                modules_available_for_making_active_Tabs.Clear()
                If string_split(0) = "True" Then
                    modules_available_for_making_active_Tabs.Add("eCAAT")

                End If
                If string_split(1) = "True" Then
                    modules_available_for_making_active_Tabs.Add("TCAAT")

                End If
                If string_split(2) = "True" Then
                    modules_available_for_making_active_Tabs.Add("eC Template")

                End If
                If string_split(3) = "True" Then
                    modules_available_for_making_active_Tabs.Add("eCAAT BI")

                End If
                If string_split(4) = "True" Then
                    modules_available_for_making_active_Tabs.Add("eCAAT TS")

                End If
                Try
                    If string_split.Length > 5 Then
                        If string_split(5) = "True" Then
                            modules_available_for_making_active_Tabs.Add("TC Template")

                        End If
                    End If
                Catch ex As Exception

                End Try
            Catch ex As Exception

            End Try


            If modules_available_for_making_active_Tabs.Count > 0 Then
            End If
        End If


    End Sub
    ''' <summary>
    ''' Holds date parts as strings. The date converter fills and joins these parts in different
    ''' orders depending on the culture.
    ''' </summary>
    Private Structure CurrentDate

        Dim Day As String
        Dim Month As String
        Dim Year As String
    End Structure

End Class
