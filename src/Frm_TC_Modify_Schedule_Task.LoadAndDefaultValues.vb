' Fills the task-editing form when it opens. First, each duration and option combo box is bound to
' a fixed label-to-value list. Then one row of the Task_Schedular table, chosen by Task_ID, is
' read and copied onto the form's text boxes, check boxes and combo boxes. The binding has to come
' first, because combo selections are set through SelectedValue, which matches against a bound
' ValueMember. Some columns are passed with their column index to Enable_check_boxs_in_Forms, and
' columns 40 to 44 go into form-level members instead of controls.
' Disable_Unchecked_Items_on_page_Load runs last, after every check box holds its stored state.
Imports System.Data.OleDb
Partial Public Class Frm_TC_Modify_Schedule_Task
    Inherits System.Windows.Forms.Form

    Private Sub Frm_TC_Modify_Schedule_Task_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim reader As OleDbDataReader
        Try
            ' Any exception from the list binding is caught here, so the record below is still
            ' read.
            Load_DefaultValues()
        Catch ex As Exception
        End Try
        Dim sql As String = Nothing
        Using con As New OleDbConnection("Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\PRISAREX\T_CAAT\Prisarex.mdb;Jet OLEDB:Database Password=;")
            con.Open()
            ' Each reader(n) below reads by position in this select list. Adding, removing or
            ' reordering a column shifts every later index, including the index numbers passed to
            ' Enable_check_boxs_in_Forms.
            sql = "Select [TaskName],[Author],[Description],[TaskType],[TriggerType],[StartBoundary],[Recur_value],[SCH_WeekDay_Names], [SCH_Month_Names],[SCH_Days],[Random_Delay],[Random_Delay_Value],[Task_Repeat],[Task_Repeat_Value],[Task_Repeat_Duration],  [After_Task_Repeat_Duration],[Trigger_Execution_TimeLimit_Status],[Trigger_Execution_TimeLimit_Value],[EndBoundary_Status],  [EndBoundary_Value],[Trigger_Enabled],[Idle_Status],[Computer_Idle_Value],  [Computer_Wait_Idle_Value],[Ceases_To_be_Idle],[Restart_idle_resumes],[Computer_is_on_AC_Power],[Computer_is_on_Battery_Power],  [Wake_the_Computer],[Allow_Demand],[Missed_Task_Run_As_Possible],[Task_Fails_Restart_every_Status],[Task_Fails_Restart_every_Time], [Task_Fails_Restart_every_Attempt],[Settings_Execution_Time_Limit_Status],[Settings_Execution_Time_Limit],[Allow_Hard_Terminate],  [Delete_task_After_Status],[Delete_task_After_Value],[Multiple_Instance_Option],[Created_Date],[Status],[Actions],[Program_or_Script],[Arguments],[Wakeup_Mode] from [Task_Schedular] where [SL_No] = ?"
            Using cmd As New OleDbCommand(sql)
                cmd.Connection = con
                ' OleDb binds each ? placeholder by position, not by name. The "@SL_No" label is
                ' not matched against the query text, so parameters must be added in placeholder
                ' order.
                cmd.Parameters.AddWithValue("@SL_No", Task_ID)
                reader = cmd.ExecuteReader
                ' If no row matches Task_ID, the controls keep the defaults bound earlier. If
                ' several rows match, the last row read overwrites the values from earlier ones.
                While reader.Read
                    txtTaskName.Text = reader(0).ToString
                    lblDomain.Text = reader(1).ToString
                    txtTaskDesc.Text = reader(2).ToString
                    ' This can select only "On a Schedule", the single entry bound to this combo.
                    cbo_Triggers_Task_Type.SelectedValue = reader(3).ToString
                    ' A DBNull column's ToString gives an empty string, and in Visual Basic a
                    ' string compared to Nothing with = is equal when it is empty. This guard
                    ' therefore skips both null and blank columns, and the same pattern guards
                    ' each optional column below.
                    If Not reader(4).ToString = Nothing Then Enable_check_boxs_in_Forms(reader(4).ToString, 4)
                    If Not reader(5).ToString = Nothing Then Enable_check_boxs_in_Forms(reader(5).ToString, 5)
                    txt_Triggers_OneTime_Recur_Days_Value.Text = reader(6).ToString
                    If Not reader(7).ToString = Nothing Then Enable_check_boxs_in_Forms(reader(7).ToString, 7)
                    If Not reader(8).ToString = Nothing Then Enable_check_boxs_in_Forms(reader(8).ToString, 8)
                    If Not reader(9).ToString = Nothing Then Enable_check_boxs_in_Forms(reader(9).ToString, 9)
                    ' The column text is converted to Boolean, so a stored "True" or "False"
                    ' becomes the check state. The other check boxes take the raw column value and
                    ' rely on the same implicit conversion.
                    chk_Triggers_advanced_settings_Delay_task.Checked = reader(10).ToString
                    ' SelectedValue is matched against the bound duration strings, so a stored
                    ' "PT1H" selects the "1 hour" entry. A value that is not in the list leaves no
                    ' item selected.
                    If Not reader(11).ToString = Nothing Then Cbo_Triggers_Advance_settings_Delay_Time.SelectedValue = reader(11)
                    Chk_Triggers_Advanced_Settings_Repeat_task.Checked = reader(12)
                    If Not reader(13).ToString = Nothing Then cbo_Triggers_advanced_settings_repeat_time.SelectedValue = reader(13)
                    If Not reader(14).ToString = Nothing Then cbo_Triggers_advance_settings_repeat_duration.SelectedValue = reader(14)
                    chk_triggers_advanced_settings_stop_repeat_task.Checked = reader(15)
                    chk_triggers_advanced_settings_stop_task.Checked = reader(16)
                    If Not reader(17).ToString = Nothing Then cbo_triggers_advanced_stop_task_time.SelectedValue = reader(17)
                    chk_Triggers_advanced_settings_expire.Checked = reader(18)
                    If Not reader(19).ToString = Nothing Then Enable_check_boxs_in_Forms(reader(19).ToString, 19)
                    chk_Triggers_Advanced_Settings_Enabled.Checked = reader(20)
                    Chk_Conditions_Idle_Settings_Start_the_task.Checked = reader(21)
                    If Not reader(22).ToString = Nothing Then Cbo_Conditions_Idle_Settings_Start_the_task_Time.SelectedValue = reader(22)
                    If Not reader(23).ToString = Nothing Then Cbo_Conditions_Idle_Settings_wait_idle_time.SelectedValue = reader(23)
                    Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked = reader(24)
                    Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked = reader(25)
                    Chk_Conditions_Power_Settings_start_the_task.Checked = reader(26)
                    Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Checked = reader(27)
                    Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked = reader(28)
                    chk_Settings_Allow_task_to_be_run_on_demand.Checked = reader(29)
                    Chk_Settings_Run_task_as_soon_as_possible.Checked = reader(30)
                    chk_Settings_If_the_task_fails_restart.Checked = reader(31)
                    If Not reader(32).ToString = Nothing Then cbo_Settings_If_the_task_fails_restart_Time.SelectedValue = reader(32)
                    ' The restart count goes into a text box rather than a combo, so any stored
                    ' text is shown exactly as read.
                    If Not reader(33).ToString = Nothing Then txt_Conditions_restart_count_value.Text = reader(33)
                    chk_Settings_Stop_the_task_if_it_runs_longerthan.Checked = reader(34)
                    If Not reader(35).ToString = Nothing Then cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.SelectedValue = reader(35)
                    chk_Settings_force_it_to_stop.Checked = reader(36)
                    chk_Settings_Delete_task_not_Scheduled.Checked = reader(37)
                    If Not reader(38).ToString = Nothing Then cbo_Settings_Delete_task_not_Scheduled_value.SelectedValue = reader(38)
                    cbo_Settings_running_instance_type.SelectedValue = reader(39)
                    ' Columns 40 to 44 are kept in form-level members rather than shown on a
                    ' control.
                    CreatedDate = reader(40)
                    TaskStatus = reader(41)
                    Action = reader(42).ToString
                    Program_script = reader(43).ToString
                    Argument = reader(44).ToString
                    'Task Options
                    If Not reader(45).ToString = Nothing Then Cbo_Conditions_System_Mode.SelectedValue = reader(45)
                End While
                ' The reader is closed before the command and connection are disposed, since an
                ' open reader holds the connection.
                reader.Close()
            End Using
            con.Close()
        End Using
        Try
            ' Runs after the loop so it sees the check box states just loaded from the row rather
            ' than the designer defaults.
            Disable_Unchecked_Items_on_page_Load()
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Binds each combo to a Dictionary through its own BindingSource. DisplayMember "Key" shows
    ''' the label and ValueMember "Value" gives the stored string, an ISO 8601 duration such as
    ''' "PT30S" for 30 seconds or "P1D" for one day. Each combo gets a separate BindingSource
    ''' because combos sharing one source would share its current position and change selection
    ''' together.
    ''' </summary>
    Private Sub Load_DefaultValues()
        Try
            Dim Delay_time As New Dictionary(Of String, String) From {
        {"30 seconds", "PT30S"},
        {"1 minute", "PT1M"},
        {"30 minutes", "PT30M"},
        {"1 hour", "PT1H"},
        {"8 hours", "PT8H"},
        {"1 day", "P1D"}
    }
            ' A BindingSource over a Dictionary lists KeyValuePair items, which is why "Key" and
            ' "Value" can be named as the display and value members.
            Dim BS_Delay_time As New BindingSource(Delay_time, Nothing)
            Cbo_Triggers_Advance_settings_Delay_Time.DataSource = BS_Delay_time
            Cbo_Triggers_Advance_settings_Delay_Time.DisplayMember = "Key"
            Cbo_Triggers_Advance_settings_Delay_Time.ValueMember = "Value"

            Dim Repeat_Times As New Dictionary(Of String, String) From {
        {"5 minutes", "PT5M"},
        {"10 minutes", "PT10M"},
        {"15 minutes", "PT15M"},
        {"30 minutes", "PT30M"},
        {"1 hour", "PT1H"}
    }
            Dim BS_Repeat_Times As New BindingSource(Repeat_Times, Nothing)
            cbo_Triggers_advanced_settings_repeat_time.DataSource = BS_Repeat_Times
            cbo_Triggers_advanced_settings_repeat_time.DisplayMember = "Key"
            cbo_Triggers_advanced_settings_repeat_time.ValueMember = "Value"


            Dim Repeat_duration As New Dictionary(Of String, String) From {
        {"Indefinitely", ""},
        {"15 minutes", "PT15M"},
        {"30 minutes", "PT30M"},
        {"1 hour", "PT1H"},
        {"12 hours", "PT12H"},
        {"1 day", "P1D"}
    }
            Dim BS_Repeat_duration As New BindingSource(Repeat_duration, Nothing)
            cbo_Triggers_advance_settings_repeat_duration.DataSource = BS_Repeat_duration
            cbo_Triggers_advance_settings_repeat_duration.DisplayMember = "Key"
            cbo_Triggers_advance_settings_repeat_duration.ValueMember = "Value"

            Dim Stop_time As New Dictionary(Of String, String) From {
        {"30 minutes", "PT30M"},
        {"1 hour", "PT1H"},
        {"2 hours", "PT2H"},
        {"4 hours", "PT4H"},
        {"8 hours", "PT8H"},
        {"12 hours", "PT12H"},
        {"1 day", "P1D"},
        {"3 days", "P3D"}
    }
            Dim BS_Stop_time As New BindingSource(Stop_time, Nothing)
            cbo_triggers_advanced_stop_task_time.DataSource = BS_Stop_time
            cbo_triggers_advanced_stop_task_time.DisplayMember = "Key"
            cbo_triggers_advanced_stop_task_time.ValueMember = "Value"
            Dim Idle_Stop_time As New Dictionary(Of String, String) From {
        {"1 minute", "PT1M"},
        {"5 minutes", "PT5M"},
        {"10 minutes", "PT10M"},
        {"15 minutes", "PT15M"},
        {"30 minutes", "PT30M"},
        {"1 hour", "PT1H"}
    }
            Dim BS_Idle_Stop_time As New BindingSource(Idle_Stop_time, Nothing)
            Cbo_Conditions_Idle_Settings_Start_the_task_Time.DataSource = BS_Idle_Stop_time
            Cbo_Conditions_Idle_Settings_Start_the_task_Time.DisplayMember = "Key"
            Cbo_Conditions_Idle_Settings_Start_the_task_Time.ValueMember = "Value"

            ' "Do not wait" maps to PT0S, a zero-length duration. "Immediately" in the delete list
            ' uses the same value.
            Dim Wait_time As New Dictionary(Of String, String) From {
            {"Do not wait", "PT0S"},
    {"1 minute", "PT1M"},
    {"5 minutes", "PT5M"},
    {"10 minutes", "PT10M"},
    {"15 minutes", "PT15M"},
    {"30 minutes", "PT30M"},
    {"1 hour", "PT1H"},
    {"2 hours", "PT2H"}
    }
            Dim BS_Wait_time As New BindingSource(Wait_time, Nothing)
            Cbo_Conditions_Idle_Settings_wait_idle_time.DataSource = BS_Wait_time
            Cbo_Conditions_Idle_Settings_wait_idle_time.DisplayMember = "Key"
            Cbo_Conditions_Idle_Settings_wait_idle_time.ValueMember = "Value"
            Dim Restart_time As New Dictionary(Of String, String) From {
        {"1 minute", "PT1M"},
        {"5 minutes", "PT5M"},
        {"10 minutes", "PT10M"},
        {"15 minutes", "PT15M"},
        {"30 minutes", "PT30M"},
        {"1 hour", "PT1H"},
        {"2 hours", "PT2H"}
    }
            Dim BS_Restart_time As New BindingSource(Restart_time, Nothing)
            cbo_Settings_If_the_task_fails_restart_Time.DataSource = BS_Restart_time
            cbo_Settings_If_the_task_fails_restart_Time.DisplayMember = "Key"
            cbo_Settings_If_the_task_fails_restart_Time.ValueMember = "Value"
            Dim Stop_times As New Dictionary(Of String, String) From {
        {"1 hour", "PT1H"},
        {"2 hours", "PT2H"},
        {"4 hours", "PT4H"},
        {"8 hours", "PT8H"},
        {"12 hours", "PT12H"},
        {"1 day", "P1D"},
        {"3 days", "P3D"}
    }
            Dim BS_Stop_times As New BindingSource(Stop_times, Nothing)
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.DataSource = BS_Stop_times
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.DisplayMember = "Key"
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.ValueMember = "Value"
            ' Durations here are counted in days only, so "365 days" is stored as P365D rather
            ' than as a year.
            Dim Delete_task As New Dictionary(Of String, String) From {
        {"Immediately", "PT0S"},
        {"30 days", "P30D"},
        {"90 days", "P90D"},
        {"180 days", "P180D"},
        {"365 days", "P365D"}
    }
            Dim BS_Delete_task As New BindingSource(Delete_task, Nothing)
            cbo_Settings_Delete_task_not_Scheduled_value.DataSource = BS_Delete_task
            cbo_Settings_Delete_task_not_Scheduled_value.DisplayMember = "Key"
            cbo_Settings_Delete_task_not_Scheduled_value.ValueMember = "Value"
            'Task Tab 
            Dim Dic_Task_Type As New Dictionary(Of String, String) From {
        {"On a Schedule", "On a Schedule"}
    }
            Dim BS_Task_Type As New BindingSource(Dic_Task_Type, Nothing)
            cbo_Triggers_Task_Type.DataSource = BS_Task_Type
            cbo_Triggers_Task_Type.DisplayMember = "Key"
            cbo_Triggers_Task_Type.ValueMember = "Value"
            'Object System Status
            Dim System_Dic_State As New Dictionary(Of String, String) From {
        {"Logout", "Logout"},
        {"Sleep", "Sleep"},
        {"Hibernate", "Hibernate"},
        {"ShutDown", "ShutDown"}
    }
            ' Label and value are identical for each mode, so the stored Wakeup_Mode text must
            ' equal one of these four names to be selected.
            Dim BS_System_State As New BindingSource(System_Dic_State, Nothing)
            Cbo_Conditions_System_Mode.DataSource = BS_System_State
            Cbo_Conditions_System_Mode.DisplayMember = "Key"
            Cbo_Conditions_System_Mode.ValueMember = "Value"

        Catch ex As Exception

        End Try
    End Sub
End Class
