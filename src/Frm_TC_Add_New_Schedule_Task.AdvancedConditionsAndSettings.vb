' Keeps the dependent controls of the task form's trigger, condition and setting options in line
' with the user's choices. Each checkbox handler turns its related combo boxes, date pickers, text
' box or nested checkbox on or off to match its own checked state, so those values can be edited
' only while the option that uses them is ticked. The repeat-interval handler rebuilds the
' repeat-duration list so that it offers only durations at least as long as the chosen interval,
' each stored as an ISO 8601 duration string. The idle handlers form a chain: ticking the first
' checkbox resets the second, and the second's own handler then resets the third.
Imports Newtonsoft.Json.Linq
Imports System.Management
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports System.Security
Partial Public Class Frm_TC_Add_New_Schedule_Task
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the duration choices whenever the interval changes. For 5, 10 or 15 minutes all
    ''' five finite durations are offered. For 30 minutes the 15-minute entry is left out, and for 1
    ''' hour both shorter entries are left out, so the offered durations are never shorter than the
    ''' interval. Any other interval value matches no branch and leaves the list unbound.
    ''' </summary>
    Private Sub cbo_Triggers_advanced_settings_repeat_time_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbo_Triggers_advanced_settings_repeat_time.SelectedIndexChanged
        Try
            Try
                ' Unbinding first drops the previous list before a new one is attached. A failure
                ' here is ignored so that the rebuild still runs.
                cbo_Triggers_advance_settings_repeat_duration.DataSource = Nothing
            Catch ex As Exception
            End Try
            If cbo_Triggers_advanced_settings_repeat_time.SelectedValue = "PT5M" Then
                Dim dateDict As New Dictionary(Of String, String)
                ' Keys are the text shown to the user and values are ISO 8601 durations, for
                ' example PT15M for 15 minutes and P1D for one day. The first entry carries no
                ' duration text.
                dateDict.Add("Indefinitely", "")
                dateDict.Add("15 minutes", "PT15M")
                dateDict.Add("30 minutes", "PT30M")
                dateDict.Add("1 hour", "PT1H")
                dateDict.Add("12 hours", "PT12H")
                dateDict.Add("1 day", "P1D")
                ' Wrapping the dictionary in a BindingSource exposes its KeyValuePair items, which
                ' is why DisplayMember and ValueMember below are Key and Value.
                Dim dateSource As New BindingSource(dateDict, Nothing)
                cbo_Triggers_advance_settings_repeat_duration.DataSource = dateSource
                cbo_Triggers_advance_settings_repeat_duration.DisplayMember = "Key"
                cbo_Triggers_advance_settings_repeat_duration.ValueMember = "Value"
            ElseIf cbo_Triggers_advanced_settings_repeat_time.SelectedValue = "PT10M" Then
                Dim dateDict As New Dictionary(Of String, String)
                dateDict.Add("Indefinitely", "")
                dateDict.Add("15 minutes", "PT15M")
                dateDict.Add("30 minutes", "PT30M")
                dateDict.Add("1 hour", "PT1H")
                dateDict.Add("12 hours", "PT12H")
                dateDict.Add("1 day", "P1D")
                Dim dateSource As New BindingSource(dateDict, Nothing)
                cbo_Triggers_advance_settings_repeat_duration.DataSource = dateSource
                cbo_Triggers_advance_settings_repeat_duration.DisplayMember = "Key"
                cbo_Triggers_advance_settings_repeat_duration.ValueMember = "Value"
            ElseIf cbo_Triggers_advanced_settings_repeat_time.SelectedValue = "PT15M" Then
                Dim dateDict As New Dictionary(Of String, String)
                dateDict.Add("Indefinitely", "")
                dateDict.Add("15 minutes", "PT15M")
                dateDict.Add("30 minutes", "PT30M")
                dateDict.Add("1 hour", "PT1H")
                dateDict.Add("12 hours", "PT12H")
                dateDict.Add("1 day", "P1D")
                Dim dateSource As New BindingSource(dateDict, Nothing)
                cbo_Triggers_advance_settings_repeat_duration.DataSource = dateSource
                cbo_Triggers_advance_settings_repeat_duration.DisplayMember = "Key"
                cbo_Triggers_advance_settings_repeat_duration.ValueMember = "Value"
            ElseIf cbo_Triggers_advanced_settings_repeat_time.SelectedValue = "PT30M" Then
                Dim dateDict As New Dictionary(Of String, String)
                dateDict.Add("Indefinitely", "")
                dateDict.Add("30 minutes", "PT30M")
                dateDict.Add("1 hour", "PT1H")
                dateDict.Add("12 hours", "PT12H")
                dateDict.Add("1 day", "P1D")
                Dim dateSource As New BindingSource(dateDict, Nothing)
                cbo_Triggers_advance_settings_repeat_duration.DataSource = dateSource
                cbo_Triggers_advance_settings_repeat_duration.DisplayMember = "Key"
                cbo_Triggers_advance_settings_repeat_duration.ValueMember = "Value"
            ElseIf cbo_Triggers_advanced_settings_repeat_time.SelectedValue = "PT1H" Then
                Dim dateDict As New Dictionary(Of String, String)
                dateDict.Add("Indefinitely", "")
                dateDict.Add("1 hour", "PT1H")
                dateDict.Add("12 hours", "PT12H")
                dateDict.Add("1 day", "P1D")
                Dim dateSource As New BindingSource(dateDict, Nothing)
                cbo_Triggers_advance_settings_repeat_duration.DataSource = dateSource
                cbo_Triggers_advance_settings_repeat_duration.DisplayMember = "Key"
                cbo_Triggers_advance_settings_repeat_duration.ValueMember = "Value"

            End If
            ' Selects the entry added second, which is the shortest finite duration rather than
            ' Indefinitely. With interval PT30M this is 30 minutes, and with PT1H it is 1 hour.
            ' When no branch bound a list, the combo is empty, index 1 is out of range, and the
            ' resulting exception falls to the outer Catch.
            cbo_Triggers_advance_settings_repeat_duration.SelectedIndex = 1
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The stop-after time can be chosen only while its checkbox is ticked. Unticking disables the
    ''' combo but keeps its last value.
    ''' </summary>
    Private Sub chk_triggers_advanced_settings_stop_task_CheckedChanged(sender As Object, e As EventArgs) Handles chk_triggers_advanced_settings_stop_task.CheckedChanged
        Try
            If chk_triggers_advanced_settings_stop_task.Checked = True Then
                cbo_triggers_advanced_stop_task_time.Enabled = True
            Else
                cbo_triggers_advanced_stop_task_time.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The expiry date and time pickers are switched together, so the expiry moment is edited as
    ''' one unit.
    ''' </summary>
    Private Sub chk_Triggers_advanced_settings_expire_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Triggers_advanced_settings_expire.CheckedChanged
        Try
            If chk_Triggers_advanced_settings_expire.Checked = True Then
                DT_Triggers_Advanced_Settings_Expire_Date.Enabled = True
                DT_Triggers_Advanced_Settings_Expire_Time.Enabled = True
            Else
                DT_Triggers_Advanced_Settings_Expire_Date.Enabled = False
                DT_Triggers_Advanced_Settings_Expire_Time.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ticking enables the idle duration and wait combos and the nested stop checkbox, and also
    ''' clears that checkbox. If it was ticked, clearing it raises its CheckedChanged, which
    ''' disables the restart checkbox further down the chain. Unticking only disables the three
    ''' controls and leaves the nested checkbox's state as it was.
    ''' </summary>
    Private Sub Chk_Conditions_Idle_Settings_Start_the_task_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Conditions_Idle_Settings_Start_the_task.CheckedChanged
        Try
            If Chk_Conditions_Idle_Settings_Start_the_task.Checked = True Then
                Cbo_Conditions_Idle_Settings_Start_the_task_Time.Enabled = True
                Cbo_Conditions_Idle_Settings_wait_idle_time.Enabled = True
                Chk_Conditions_Idle_Settings_Stop_if_the_computer.Enabled = True
                Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked = False
            Else
                Cbo_Conditions_Idle_Settings_Start_the_task_Time.Enabled = False
                Cbo_Conditions_Idle_Settings_wait_idle_time.Enabled = False
                Chk_Conditions_Idle_Settings_Stop_if_the_computer.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Second link of the idle chain. Ticking enables the restart checkbox and resets it to
    ''' unticked, so restart must be chosen again each time this option is turned on.
    ''' </summary>
    Private Sub Chk_Conditions_Idle_Settings_Stop_if_the_computer_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Conditions_Idle_Settings_Stop_if_the_computer.CheckedChanged
        Try
            If Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked = True Then
                Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Enabled = True
                Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked = False
            Else
                Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The battery stop option applies only when the power start condition is ticked, so it is
    ''' enabled only then. Its checked state is left untouched either way.
    ''' </summary>
    Private Sub Chk_Conditions_Power_Settings_start_the_task_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Conditions_Power_Settings_start_the_task.CheckedChanged
        Try
            If Chk_Conditions_Power_Settings_start_the_task.Checked = True Then
                Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Enabled = True
            Else
                Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Both the restart interval and the restart count text box follow this checkbox, so neither
    ''' can be edited while restart on failure is off.
    ''' </summary>
    Private Sub chk_Settings_If_the_task_fails_restart_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Settings_If_the_task_fails_restart.CheckedChanged
        Try
            If chk_Settings_If_the_task_fails_restart.Checked = True Then
                cbo_Settings_If_the_task_fails_restart_Time.Enabled = True
                txt_Conditions_restart_count_value.Enabled = True
            Else
                cbo_Settings_If_the_task_fails_restart_Time.Enabled = False
                txt_Conditions_restart_count_value.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enables the maximum run time choice only while the time limit option is ticked.
    ''' </summary>
    Private Sub chk_Settings_Stop_the_task_if_it_runs_longerthan_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Settings_Stop_the_task_if_it_runs_longerthan.CheckedChanged
        Try
            If chk_Settings_Stop_the_task_if_it_runs_longerthan.Checked = True Then
                cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.Enabled = True
            Else
                cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enables the delay choice for deleting an unscheduled task only while that option is ticked.
    ''' </summary>
    Private Sub chk_Settings_Delete_task_not_Scheduled_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Settings_Delete_task_not_Scheduled.CheckedChanged
        Try
            If chk_Settings_Delete_task_not_Scheduled.Checked = True Then
                cbo_Settings_Delete_task_not_Scheduled_value.Enabled = True
            Else
                cbo_Settings_Delete_task_not_Scheduled_value.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
