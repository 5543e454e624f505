' Sets up the form for adding a scheduled task. On load it binds the duration, task-type and
' system-mode combo boxes to lists that pair display text with an ISO 8601 duration or mode
' string, then selects default entries by index, disables controls whose enabling option starts
' unchecked, and fills the trigger and expiry pickers with the current time. The list binding has
' to finish before those indexes are assigned, because each index points into the bound list.
' After load, the trigger radio buttons choose which schedule groups are visible and the monthly
' buttons choose which day controls are usable. The delay and repeat checkboxes turn their combo
' boxes on and off. Most steps sit in empty Try/Catch blocks, so a failing step is skipped
' silently.
Partial Public Class Frm_TC_Add_New_Schedule_Task
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Calls Load_DefaultValues first, before anything else, because every SelectedIndex below is a
    ''' position in a list bound there. If a list was never bound, assigning an index past its items
    ''' throws, and the outer Catch then skips every later step, including the date defaults, the
    ''' focus and the domain label.
    ''' </summary>
    Private Sub Frm_TC_Add_New_Schedule_Task_Load(sender As Object, e As EventArgs)
        Try


            ' Wrapped separately so a failure while binding still lets the default selections
            ' below run.
            Try
                Load_DefaultValues()
            Catch ex As Exception

            End Try
            Cbo_Conditions_System_Mode.Enabled = False
            ' Setting Checked raises CheckedChanged when the button was not already checked, so
            ' the one-time handler hides the Monthly and Weekly groups at startup.
            rb_Triggers_One_Time.Checked = True
            cbo_Triggers_Task_Type.SelectedIndex = 0
            Cbo_Triggers_Advance_settings_Delay_Time.SelectedIndex = 0
            ' Assumes items appear in the order they were added: index 4 of 5 minutes, 10 minutes,
            ' 15 minutes, 30 minutes, 1 hour selects "1 hour" (PT1H).
            cbo_Triggers_advanced_settings_repeat_time.SelectedIndex = 4
            ' Index 7 is the last of the eight entries, "3 days" (P3D).
            cbo_triggers_advanced_stop_task_time.SelectedIndex = 7

            ' These controls start disabled. The delay and repeat checkbox handlers enable the
            ' first four again when their box is checked.
            Cbo_Triggers_Advance_settings_Delay_Time.Enabled = False
            cbo_Triggers_advanced_settings_repeat_time.Enabled = False
            cbo_Triggers_advance_settings_repeat_duration.Enabled = False
            chk_triggers_advanced_settings_stop_repeat_task.Enabled = False
            cbo_triggers_advanced_stop_task_time.Enabled = False
            DT_Triggers_Advanced_Settings_Expire_Date.Enabled = False
            DT_Triggers_Advanced_Settings_Expire_Time.Enabled = False
            chk_Triggers_Advanced_Settings_Enabled.Checked = True

            ' Index 2 of 1 minute, 5 minutes, 10 minutes selects "10 minutes". Index 6 on the next
            ' line counts from "Do not wait" at 0 and selects "1 hour".
            Cbo_Conditions_Idle_Settings_Start_the_task_Time.SelectedIndex = 2
            Cbo_Conditions_Idle_Settings_wait_idle_time.SelectedIndex = 6

            Cbo_Conditions_Idle_Settings_Start_the_task_Time.Enabled = False
            Cbo_Conditions_Idle_Settings_wait_idle_time.Enabled = False
            Chk_Conditions_Idle_Settings_Stop_if_the_computer.Enabled = False
            Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Enabled = False

            Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Enabled = False
            ' The battery-stop option starts checked but disabled, so it cannot be changed until
            ' code elsewhere enables it.
            Chk_Conditions_Power_Settings_start_the_task.Checked = True
            Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Checked = True

            chk_Settings_Allow_task_to_be_run_on_demand.Checked = True
            cbo_Settings_If_the_task_fails_restart_Time.SelectedIndex = 0
            cbo_Settings_If_the_task_fails_restart_Time.Enabled = False
            txt_Conditions_restart_count_value.Enabled = False
            ' Index 6 is "3 days", the last of the seven stop values, which run from 1 hour up.
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.SelectedIndex = 6
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.Enabled = False
            chk_Settings_Stop_the_task_if_it_runs_longerthan.Checked = True
            chk_Settings_force_it_to_stop.Checked = True
            ' Index 1 selects "30 days" (P30D), because "Immediately" sits at index 0.
            cbo_Settings_Delete_task_not_Scheduled_value.SelectedIndex = 1
            cbo_Settings_Delete_task_not_Scheduled_value.Enabled = False
            ' This combo box is not bound in Load_DefaultValues, so index 2 depends on the items
            ' the control already has.
            cbo_Settings_running_instance_type.SelectedIndex = 2
            cbo_Settings_running_instance_type.Enabled = False
            ' Count - 1 always selects the last entry, "ShutDown", whether the list holds three
            ' items or four, depending on the hibernation check.
            Cbo_Conditions_System_Mode.SelectedIndex = Cbo_Conditions_System_Mode.Items.Count - 1



            Try
                ' The pickers have their own Try, so a rejected value does not prevent the focus
                ' and domain label below.
                DT_Triggers_StartDate.Value = Now().Date
                ' Keeps the picker's existing date part and takes only the current hour, minute
                ' and second, dropping milliseconds. At 14:05:33.250 the picker shows 14:05:33.
                DT_Triggers_StartTime.Value = New Date(DT_Triggers_StartTime.Value.Year, DT_Triggers_StartTime.Value.Month, DT_Triggers_StartTime.Value.Day, Now.TimeOfDay.Hours, Now.TimeOfDay.Minutes, Now.TimeOfDay.Seconds)
                DT_Triggers_Advanced_Settings_Expire_Date.Value = Now().Date
                DT_Triggers_Advanced_Settings_Expire_Time.Value = New Date(DT_Triggers_Advanced_Settings_Expire_Time.Value.Year, DT_Triggers_Advanced_Settings_Expire_Time.Value.Month, DT_Triggers_Advanced_Settings_Expire_Time.Value.Day, Now.TimeOfDay.Hours, Now.TimeOfDay.Minutes, Now.TimeOfDay.Seconds)
            Catch ex As Exception

            End Try
            txtTaskName.Focus()
            lblDomain.Text = Environment.UserDomainName & "\" & Environment.UserName
        Catch ex As Exception

        End Try
    End Sub
    'Load Default values
    Private Sub Load_DefaultValues()
        ' Removes any existing Scheduler.xml before the lists are built. A failing existence check
        ' or delete is swallowed, so binding still runs.
        Try
            If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\Scheduler.xml") = True Then
                IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\Scheduler.xml")
            End If
        Catch ex As Exception
        End Try

        Try


            ' Each dictionary key is the text shown in the combo box. Its value becomes
            ' SelectedValue through ValueMember "Value", so reading code gets the duration string
            ' rather than the text. All bindings below share one Try, so a duplicate key passed to
            ' Add throws and leaves every later combo box unbound.
            Dim keyValueApp As New Dictionary(Of String, String)
            keyValueApp.Add("30 seconds", "PT30S")
            keyValueApp.Add("1 minute", "PT1M")
            keyValueApp.Add("30 minutes", "PT30M")
            keyValueApp.Add("1 hour", "PT1H")
            keyValueApp.Add("8 hours", "PT8H")
            keyValueApp.Add("1 day", "P1D")
            ' BindingSource exposes the dictionary's KeyValuePair entries. That is why
            ' DisplayMember and ValueMember name the Key and Value properties.
            Dim keyValueBindingSourceApp = New BindingSource(keyValueApp, Nothing)
            ' combo box delay time 
            Cbo_Triggers_Advance_settings_Delay_Time.DataSource = keyValueBindingSourceApp
            Cbo_Triggers_Advance_settings_Delay_Time.DisplayMember = "Key"
            Cbo_Triggers_Advance_settings_Delay_Time.ValueMember = "Value"

            ' Repeat intervals. The default "1 hour" at index 4 in the load handler relies on this
            ' exact order.
            Dim keyValueApp2 As New Dictionary(Of String, String)
            keyValueApp2.Add("5 minutes", "PT5M")
            keyValueApp2.Add("10 minutes", "PT10M")
            keyValueApp2.Add("15 minutes", "PT15M")
            keyValueApp2.Add("30 minutes", "PT30M")
            keyValueApp2.Add("1 hour", "PT1H")
            Dim keyValueBindingSourceApp2 = New BindingSource(keyValueApp2, Nothing)
            ' combo box repeat 
            cbo_Triggers_advanced_settings_repeat_time.DataSource = keyValueBindingSourceApp2
            cbo_Triggers_advanced_settings_repeat_time.DisplayMember = "Key"
            cbo_Triggers_advanced_settings_repeat_time.ValueMember = "Value"


            ' Repeat durations. This list is bound here, but the load handler sets no default
            ' index for it.
            Dim keyValueApp3 As New Dictionary(Of String, String)
            keyValueApp3.Add("Indefinitely", "")
            keyValueApp3.Add("15 minutes", "PT15M")
            keyValueApp3.Add("30 minutes", "PT30M")
            keyValueApp3.Add("1 hour", "PT1H")
            keyValueApp3.Add("12 hours", "PT12H")
            keyValueApp3.Add("1 day", "P1D")
            Dim keyValueBindingSourceApp3 = New BindingSource(keyValueApp3, Nothing)
            ' combo box for the repeat duration 
            cbo_Triggers_advance_settings_repeat_duration.DataSource = keyValueBindingSourceApp3
            cbo_Triggers_advance_settings_repeat_duration.DisplayMember = "Key"
            cbo_Triggers_advance_settings_repeat_duration.ValueMember = "Value"

            Dim keyValueApp4 As New Dictionary(Of String, String)
            keyValueApp4.Add("30 minutes", "PT30M")
            keyValueApp4.Add("1 hour", "PT1H")
            keyValueApp4.Add("2 hours", "PT2H")
            keyValueApp4.Add("4 hours", "PT4H")
            keyValueApp4.Add("8 hours", "PT8H")
            keyValueApp4.Add("12 hours", "PT12H")
            keyValueApp4.Add("1 day", "P1D")
            keyValueApp4.Add("3 days", "P3D")
            Dim keyValueBindingSourceApp4 = New BindingSource(keyValueApp4, Nothing)
            ' combo box for the stop tasks 
            cbo_triggers_advanced_stop_task_time.DataSource = keyValueBindingSourceApp4
            cbo_triggers_advanced_stop_task_time.DisplayMember = "Key"
            cbo_triggers_advanced_stop_task_time.ValueMember = "Value"

            ' Idle-start choices. Note that the load handler indexes into this list, not the wait
            ' list.
            Dim keyValueApp6 As New Dictionary(Of String, String)
            keyValueApp6.Add("1 minute", "PT1M")
            keyValueApp6.Add("5 minutes", "PT5M")
            keyValueApp6.Add("10 minutes", "PT10M")
            keyValueApp6.Add("15 minutes", "PT15M")
            keyValueApp6.Add("30 minutes", "PT30M")
            keyValueApp6.Add("1 hour", "PT1H")
            Dim keyValueBindingSourceApp6 = New BindingSource(keyValueApp6, Nothing)
            ' combo box for the start the task 
            Cbo_Conditions_Idle_Settings_Start_the_task_Time.DataSource = keyValueBindingSourceApp6
            Cbo_Conditions_Idle_Settings_Start_the_task_Time.DisplayMember = "Key"
            Cbo_Conditions_Idle_Settings_Start_the_task_Time.ValueMember = "Value"

            ' "Do not wait" maps to a zero-length duration, PT0S, and occupies index 0.
            Dim keyValueApp7 As New Dictionary(Of String, String)
            keyValueApp7.Add("Do not wait", "PT0S")
            keyValueApp7.Add("1 minute", "PT1M")
            keyValueApp7.Add("5 minutes", "PT5M")
            keyValueApp7.Add("10 minutes", "PT10M")
            keyValueApp7.Add("15 minutes", "PT15M")
            keyValueApp7.Add("30 minutes", "PT30M")
            keyValueApp7.Add("1 hour", "PT1H")
            keyValueApp7.Add("2 hours", "PT2H")
            Dim keyValueBindingSourceApp7 = New BindingSource(keyValueApp7, Nothing)
            ' combo box for the wait time to run the task 
            Cbo_Conditions_Idle_Settings_wait_idle_time.DataSource = keyValueBindingSourceApp7
            Cbo_Conditions_Idle_Settings_wait_idle_time.DisplayMember = "Key"
            Cbo_Conditions_Idle_Settings_wait_idle_time.ValueMember = "Value"


            Dim keyValueApp8 As New Dictionary(Of String, String)
            keyValueApp8.Add("1 minute", "PT1M")
            keyValueApp8.Add("5 minutes", "PT5M")
            keyValueApp8.Add("10 minutes", "PT10M")
            keyValueApp8.Add("15 minutes", "PT15M")
            keyValueApp8.Add("30 minutes", "PT30M")
            keyValueApp8.Add("1 hour", "PT1H")
            keyValueApp8.Add("2 hours", "PT2H")

            Dim keyValueBindingSourceApp8 = New BindingSource(keyValueApp8, Nothing)
            ' combo box for the restart the task 
            cbo_Settings_If_the_task_fails_restart_Time.DataSource = keyValueBindingSourceApp8
            cbo_Settings_If_the_task_fails_restart_Time.DisplayMember = "Key"
            cbo_Settings_If_the_task_fails_restart_Time.ValueMember = "Value"


            Dim keyValueAppStop As New Dictionary(Of String, String)
            keyValueAppStop.Add("1 hour", "PT1H")
            keyValueAppStop.Add("2 hours", "PT2H")
            keyValueAppStop.Add("4 hours", "PT4H")
            keyValueAppStop.Add("8 hours", "PT8H")
            keyValueAppStop.Add("12 hours", "PT12H")
            keyValueAppStop.Add("1 day", "P1D")
            keyValueAppStop.Add("3 days", "P3D")

            Dim keyValueBindingSourceAppStop = New BindingSource(keyValueAppStop, Nothing)
            ' combo box for the stop the task 
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.DataSource = keyValueBindingSourceAppStop
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.DisplayMember = "Key"
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.ValueMember = "Value"


            ' "Immediately" also maps to PT0S. The remaining entries are whole-day durations.
            Dim keyValueAppdelete As New Dictionary(Of String, String)
            keyValueAppdelete.Add("Immediately", "PT0S")
            keyValueAppdelete.Add("30 days", "P30D")
            keyValueAppdelete.Add("90 days", "P90D")
            keyValueAppdelete.Add("180 days", "P180D")
            keyValueAppdelete.Add("365 days", "P365D")

            Dim keyValueBindingSourceAppdelete = New BindingSource(keyValueAppdelete, Nothing)
            ' combo box for the delete the task 
            cbo_Settings_Delete_task_not_Scheduled_value.DataSource = keyValueBindingSourceAppdelete
            cbo_Settings_Delete_task_not_Scheduled_value.DisplayMember = "Key"
            cbo_Settings_Delete_task_not_Scheduled_value.ValueMember = "Value"

            ' A single entry, so index 0 set at load is the only possible choice.
            Dim keyValueApp12 As New Dictionary(Of String, String)
            keyValueApp12.Add("On a Schedule", "On a Schedule")
            Dim keyValueBindingSourceApp12 = New BindingSource(keyValueApp12, Nothing)
            ' combo box for the task type
            cbo_Triggers_Task_Type.DataSource = keyValueBindingSourceApp12
            cbo_Triggers_Task_Type.DisplayMember = "Key"
            cbo_Triggers_Task_Type.ValueMember = "Value"

            ' Built in a fixed order: Logout, Sleep, the optional Hibernate, then ShutDown last.
            ' The load handler relies on ShutDown being last.
            Dim keyValueApp9 As New Dictionary(Of String, String)
            keyValueApp9.Add("Logout", "Logout")
            keyValueApp9.Add("Sleep", "Sleep")

            ' A registry read failure is swallowed, so Hibernate is left out while ShutDown is
            ' still added after it.
            Try
                If IsHibernationEnabled() = True Then
                    keyValueApp9.Add("Hibernate", "Hibernate")
                End If
            Catch ex As Exception

            End Try


            keyValueApp9.Add("ShutDown", "ShutDown")
            Dim keyValueBindingSourceApp9 = New BindingSource(keyValueApp9, Nothing)
            ' combo box for the System state 
            Cbo_Conditions_System_Mode.DataSource = keyValueBindingSourceApp9
            Cbo_Conditions_System_Mode.DisplayMember = "Key"
            Cbo_Conditions_System_Mode.ValueMember = "Value"

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns the registry value as Boolean through implicit conversion. When the HibernateEnabled
    ''' value is missing, the default 1 makes the result True. When the whole key is missing,
    ''' GetValue returns Nothing, which converts to False. A stored 0 gives False, and any other
    ''' number gives True.
    ''' </summary>
    Function IsHibernationEnabled() As Boolean

        Return My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SYSTEM\CurrentControlSet\Control\Power", "HibernateEnabled", 1)

    End Function
    ''' <summary>
    ''' DirectCast throws InvalidCastException unless file is a Byte array. WriteAllBytes is called
    ''' with append set to False, so an existing file is replaced, not extended.
    ''' </summary>
    Sub SavefromResources(ByVal filepath As String, ByVal file As Object)
        Dim content As Byte() = DirectCast(file, Byte())

        My.Computer.FileSystem.WriteAllBytes(filepath, content, False)
    End Sub
    ''' <summary>
    ''' It does not test Checked, so it also runs when this button loses its check, not only when it
    ''' gains one.
    ''' </summary>
    Private Sub rb_Triggers_One_Time_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Triggers_One_Time.CheckedChanged
        Try
            Grp_Triggers_Monthly.Visible = False
            Grp_Triggers_Weekly.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Daily reuses the Weekly group with the unit label set to "Days" and the weekday selectors
    ''' hidden.
    ''' </summary>
    Private Sub rb_Triggers_Daily_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Triggers_Daily.CheckedChanged
        Try
            Grp_Triggers_Monthly.Visible = False
            lbl_Triggers_OneTime_Recur_2.Text = "Days"
            Grp_Triggers_WeekDays.Visible = False
            Grp_Triggers_Weekly.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Weekly shows the same group as Daily, but with the weekday selectors visible and the label
    ''' changed to weeks.
    ''' </summary>
    Private Sub rb_Triggers_Weekly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Triggers_Weekly.CheckedChanged
        Try
            Grp_Triggers_Monthly.Visible = False
            Grp_Triggers_WeekDays.Visible = True
            lbl_Triggers_OneTime_Recur_2.Text = "weeks on : "
            Grp_Triggers_Weekly.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checking the day-of-month button raises its handler, which enables the Day controls. If that
    ''' button was already checked, no event fires and the existing enabled state stays.
    ''' </summary>
    Private Sub rb_Triggers_Monthly_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Triggers_Monthly.CheckedChanged
        Try
            Grp_Triggers_Monthly.Visible = True
            rb_Triggers_Monthly_Day.Checked = True
            Grp_Triggers_Weekly.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shared by both monthly buttons, so it branches on which one is checked rather than on
    ''' sender. When neither is checked, nothing changes.
    ''' </summary>
    Private Sub rb_Triggers_Monthly_Day_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Triggers_Monthly_on.CheckedChanged, rb_Triggers_Monthly_Day.CheckedChanged
        Try
            ' Day mode: Day1 through Day31 become usable and the ordinal and weekday controls are
            ' disabled. The other branch does the inverse, so only one way of choosing days is
            ' usable at a time.
            If rb_Triggers_Monthly_Day.Checked = True Then
                Grp_Triggers_Monthly.Visible = True
                Grp_Triggers_Weekly.Visible = False

                Day1.Enabled = True
                Day2.Enabled = True
                Day3.Enabled = True
                Day4.Enabled = True
                Day5.Enabled = True
                Day6.Enabled = True
                Day7.Enabled = True
                Day8.Enabled = True
                Day9.Enabled = True
                Day10.Enabled = True
                Day11.Enabled = True
                Day12.Enabled = True
                Day13.Enabled = True
                Day14.Enabled = True
                Day15.Enabled = True
                Day16.Enabled = True
                Day17.Enabled = True
                Day18.Enabled = True
                Day19.Enabled = True
                Day20.Enabled = True
                Day21.Enabled = True
                Day22.Enabled = True
                Day23.Enabled = True
                Day24.Enabled = True
                Day25.Enabled = True
                Day26.Enabled = True
                Day27.Enabled = True
                Day28.Enabled = True
                Day29.Enabled = True
                Day30.Enabled = True
                Day31.Enabled = True


                First.Enabled = False
                Second.Enabled = False
                Third.Enabled = False
                Fourth.Enabled = False
                MMonday.Enabled = False
                MTuesday.Enabled = False
                MWednesday.Enabled = False
                MThursday.Enabled = False
                MFriday.Enabled = False
                MSaturday.Enabled = False
                MSunday.Enabled = False


            ElseIf rb_Triggers_Monthly_on.Checked = True Then
                Grp_Triggers_Monthly.Visible = True
                Grp_Triggers_Weekly.Visible = False
                Day1.Enabled = False
                Day2.Enabled = False
                Day3.Enabled = False
                Day4.Enabled = False
                Day5.Enabled = False
                Day6.Enabled = False
                Day7.Enabled = False
                Day8.Enabled = False
                Day9.Enabled = False
                Day10.Enabled = False
                Day11.Enabled = False
                Day12.Enabled = False
                Day13.Enabled = False
                Day14.Enabled = False
                Day15.Enabled = False
                Day16.Enabled = False
                Day17.Enabled = False
                Day18.Enabled = False
                Day19.Enabled = False
                Day20.Enabled = False
                Day21.Enabled = False
                Day22.Enabled = False
                Day23.Enabled = False
                Day24.Enabled = False
                Day25.Enabled = False
                Day26.Enabled = False
                Day27.Enabled = False
                Day28.Enabled = False
                Day29.Enabled = False
                Day30.Enabled = False
                Day31.Enabled = False

                First.Enabled = True
                Second.Enabled = True
                Third.Enabled = True
                Fourth.Enabled = True
                MMonday.Enabled = True
                MTuesday.Enabled = True
                MWednesday.Enabled = True
                MThursday.Enabled = True
                MFriday.Enabled = True
                MSaturday.Enabled = True
                MSunday.Enabled = True

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The delay combo box's Enabled state mirrors the checkbox exactly, matching the disabled
    ''' state set at load.
    ''' </summary>
    Private Sub chk_Triggers_advanced_settings_Delay_task_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Triggers_advanced_settings_Delay_task.CheckedChanged
        Try
            If chk_Triggers_advanced_settings_Delay_task.Checked = True Then
                Cbo_Triggers_Advance_settings_Delay_Time.Enabled = True
            Else
                Cbo_Triggers_Advance_settings_Delay_Time.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Turns the repeat interval, the repeat duration and the stop-repeat checkbox on and off
    ''' together. The stop-task time combo box is not changed here.
    ''' </summary>
    Private Sub Chk_Triggers_Advanced_Settings_Repeat_task_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Triggers_Advanced_Settings_Repeat_task.CheckedChanged
        Try
            If Chk_Triggers_Advanced_Settings_Repeat_task.Checked = True Then
                cbo_Triggers_advanced_settings_repeat_time.Enabled = True
                cbo_Triggers_advance_settings_repeat_duration.Enabled = True
                chk_triggers_advanced_settings_stop_repeat_task.Enabled = True
            Else
                cbo_Triggers_advanced_settings_repeat_time.Enabled = False
                cbo_Triggers_advance_settings_repeat_duration.Enabled = False
                chk_triggers_advanced_settings_stop_repeat_task.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
