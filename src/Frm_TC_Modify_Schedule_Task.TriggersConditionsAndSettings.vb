' Fills the task-editing form's trigger, condition and setting controls from stored field strings,
' and keeps dependent controls enabled only while the checkbox or radio that governs them allows
' it. Enable_check_boxs_in_Forms takes one string plus a numeric code that says which group of
' controls the string fills. Disable_Unchecked_Items_on_page_Load reads the resulting Checked
' states and disables the dependents of every cleared box. The CheckedChanged handlers then keep
' the same pairs in step as the user clicks. Every event handler wraps its body in an empty
' Try/Catch, so a failure leaves controls as they were.
Imports System.Drawing.Imaging
Imports System.Windows
Imports System.Windows.Forms
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Win32
Partial Public Class Frm_TC_Modify_Schedule_Task
    Inherits System.Windows.Forms.Form

#Region "Modify Function"

    ''' <summary>
    ''' The drvalue code picks how DB_Field is read: 4 selects a trigger-kind radio by name, 5 and
    ''' 19 parse a date and time, and 7, 8 and 9 parse comma-separated flag lists of 7, 12 and 31
    ''' items. Any other code does nothing. Each branch has its own empty Try/Catch, so bad input
    ''' fails silently and can leave a group only partly filled.
    ''' </summary>
    Private Sub Enable_check_boxs_in_Forms(ByVal DB_Field As String, ByVal drvalue As Integer)
        If drvalue = 4 Then
            Try
                ' Matching is by exact text with the default binary comparison, so "daily" selects
                ' nothing. Setting a radio raises its CheckedChanged handler below, and that
                ' handler sets which trigger groups are visible.
                Select Case DB_Field
                    Case "OneTime"
                        rb_Triggers_One_Time.Checked = True
                    Case "Daily"
                        rb_Triggers_Daily.Checked = True
                    Case "Weekly"
                        rb_Triggers_Weekly.Checked = True
                    Case "Monthly"
                        rb_Triggers_Monthly.Checked = True
                End Select
            Catch ex As Exception
            End Try

        ElseIf drvalue = 5 Then
            Try
                Dim S_Date() As String
                Dim S_Time() As String
                ' The value is expected as a date part, then "T", then hh:mm:ss. Only the part
                ' before "T" goes to the start-date picker, and CDate reads it with the current
                ' culture's date rules.
                S_Date = DB_Field.Split("T"c)
                DT_Triggers_StartDate.Value = CDate(S_Date(0))

                ' The date picker has already been updated at this point. If there is no "T", or
                ' the time has fewer than three colon-separated parts, the exception is thrown
                ' here and the time picker keeps its old value.
                S_Time = S_Date(1).Split(":"c)
                Dim Hrs As String = S_Time(0)
                Dim Mins As String = S_Time(1)
                Dim secs As String = S_Time(2)

                ' Only the time of day is taken from the string; the picker keeps its own current
                ' year, month and day. For "14:05:30", Hrs becomes 14, Mins 5 and secs 30.
                DT_Triggers_StartTime.Value = New DateTime(DT_Triggers_StartTime.Value.Year, DT_Triggers_StartTime.Value.Month, DT_Triggers_StartTime.Value.Day,
                                         CInt(Hrs), CInt(Mins), CInt(secs)) 'Month, Day, Hour, Minute, Second
            Catch ex As Exception
            End Try
        ElseIf drvalue = 7 Then
            Try
                Dim Select_Weeks() As String
                ' Seven items are expected, Sunday first. CBool accepts "True"/"False" in any
                ' case, and also numeric strings, where 0 is False. For example,
                ' "True,False,False,False,False,False,True" checks Sunday and Saturday only. If
                ' the list is short or an item will not convert, the boxes before that point are
                ' set and the rest keep their previous state.
                Select_Weeks = DB_Field.Split(","c)
                RdoWeeklyEverySunday.Checked = CBool(Select_Weeks(0))
                RdoWeeklyEveryMonday.Checked = CBool(Select_Weeks(1))
                RdoWeeklyEveryTuesday.Checked = CBool(Select_Weeks(2))
                RdoWeeklyEveryWednesday.Checked = CBool(Select_Weeks(3))
                RdoWeeklyEveryThursday.Checked = CBool(Select_Weeks(4))
                RdoWeeklyEveryFriday.Checked = CBool(Select_Weeks(5))
                RdoWeeklyEverySaturday.Checked = CBool(Select_Weeks(6))
            Catch ex As Exception
            End Try
        ElseIf drvalue = 8 Then
            Try
                Dim Select_Months() As String
                ' Twelve items are expected, January first, and are converted with the same CBool
                ' rules. A short or bad list stops part way through, leaving the later month boxes
                ' unchanged.
                Select_Months = DB_Field.Split(","c)
                CheckBoxJan.Checked = CBool(Select_Months(0))
                CheckBoxFeb.Checked = CBool(Select_Months(1))
                CheckBoxMarch.Checked = CBool(Select_Months(2))
                CheckBoxApril.Checked = CBool(Select_Months(3))
                CheckBoxMay.Checked = CBool(Select_Months(4))
                CheckBoxJune.Checked = CBool(Select_Months(5))
                CheckBoxJuly.Checked = CBool(Select_Months(6))
                CheckBoxAugust.Checked = CBool(Select_Months(7))
                CheckBoxSeptember.Checked = CBool(Select_Months(8))
                CheckBoxOctober.Checked = CBool(Select_Months(9))
                CheckBoxNovember.Checked = CBool(Select_Months(10))
                CheckBoxDecember.Checked = CBool(Select_Months(11))

            Catch ex As Exception
            End Try
        ElseIf drvalue = 9 Then
            Try
                Dim Select_Days() As String
                ' Thirty-one items are expected; item i sets the box Day(i+1), so the first item
                ' sets Day1. Conversion and partial-failure behaviour are the same as for the week
                ' and month lists.
                Select_Days = DB_Field.Split(","c)
                Day1.Checked = CBool(Select_Days(0))
                Day2.Checked = CBool(Select_Days(1))
                Day3.Checked = CBool(Select_Days(2))
                Day4.Checked = CBool(Select_Days(3))
                Day5.Checked = CBool(Select_Days(4))
                Day6.Checked = CBool(Select_Days(5))
                Day7.Checked = CBool(Select_Days(6))
                Day8.Checked = CBool(Select_Days(7))
                Day9.Checked = CBool(Select_Days(8))
                Day10.Checked = CBool(Select_Days(9))
                Day11.Checked = CBool(Select_Days(10))
                Day12.Checked = CBool(Select_Days(11))
                Day13.Checked = CBool(Select_Days(12))
                Day14.Checked = CBool(Select_Days(13))
                Day15.Checked = CBool(Select_Days(14))
                Day16.Checked = CBool(Select_Days(15))
                Day17.Checked = CBool(Select_Days(16))
                Day18.Checked = CBool(Select_Days(17))
                Day19.Checked = CBool(Select_Days(18))
                Day20.Checked = CBool(Select_Days(19))
                Day21.Checked = CBool(Select_Days(20))
                Day22.Checked = CBool(Select_Days(21))
                Day23.Checked = CBool(Select_Days(22))
                Day24.Checked = CBool(Select_Days(23))
                Day25.Checked = CBool(Select_Days(24))
                Day26.Checked = CBool(Select_Days(25))
                Day27.Checked = CBool(Select_Days(26))
                Day28.Checked = CBool(Select_Days(27))
                Day29.Checked = CBool(Select_Days(28))
                Day30.Checked = CBool(Select_Days(29))
                Day31.Checked = CBool(Select_Days(30))

            Catch ex As Exception
            End Try

        ElseIf drvalue = 19 Then
            ' This branch parses the same layout as code 5, but it fills the expiry date and time
            ' pickers instead of the start pickers.
            Try
                Dim S_Date() As String
                Dim S_Time() As String
                S_Date = DB_Field.Split("T"c)
                DT_Triggers_Advanced_Settings_Expire_Date.Value = CDate(S_Date(0))

                ' As with the start time, the expiry date is already written before the time is
                ' split. A value without "T" or without seconds changes only the expiry date.
                S_Time = S_Date(1).Split(":"c)
                Dim Hrs As String = S_Time(0)
                Dim Mins As String = S_Time(1)
                Dim secs As String = S_Time(2)


                ' The expiry time picker keeps its own date and takes only hours, minutes and
                ' seconds from the string.
                DT_Triggers_Advanced_Settings_Expire_Time.Value = New DateTime(DT_Triggers_Advanced_Settings_Expire_Time.Value.Year, DT_Triggers_Advanced_Settings_Expire_Time.Value.Month,
                                                                DT_Triggers_Advanced_Settings_Expire_Time.Value.Day,
                                                                CInt(Hrs), CInt(Mins), CInt(secs)) 'Month, Day, Hour, Minute, Second
            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' This only ever disables controls and never enables them, so it gives the right picture only
    ''' after the governing checkboxes hold their loaded values. Unlike the handlers, it has no
    ''' Try/Catch.
    ''' </summary>
    Private Sub Disable_Unchecked_Items_on_page_Load()
        If chk_Triggers_advanced_settings_Delay_task.Checked = False Then
            Cbo_Triggers_Advance_settings_Delay_Time.Enabled = False
        End If

        ' Turning repeat off also disables the checkbox that stops repeating tasks, not just the
        ' two combo boxes.
        If Chk_Triggers_Advanced_Settings_Repeat_task.Checked = False Then
            cbo_Triggers_advanced_settings_repeat_time.Enabled = False
            cbo_Triggers_advance_settings_repeat_duration.Enabled = False
            chk_triggers_advanced_settings_stop_repeat_task.Enabled = False
        End If

        If chk_triggers_advanced_settings_stop_task.Checked = False Then
            cbo_triggers_advanced_stop_task_time.Enabled = False
        End If

        If chk_Triggers_advanced_settings_expire.Checked = False Then
            DT_Triggers_Advanced_Settings_Expire_Date.Enabled = False
            DT_Triggers_Advanced_Settings_Expire_Time.Enabled = False
        End If

        ' The stop-if checkbox is disabled here when idle start is off, but its own Checked value
        ' is left untouched.
        If Chk_Conditions_Idle_Settings_Start_the_task.Checked = False Then
            Cbo_Conditions_Idle_Settings_Start_the_task_Time.Enabled = False
            Cbo_Conditions_Idle_Settings_wait_idle_time.Enabled = False
            Chk_Conditions_Idle_Settings_Stop_if_the_computer.Enabled = False
        End If

        ' This is tested on its own, separately from idle start. So a checked stop-if box leaves
        ' the restart checkbox enabled even when idle start is off.
        If Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked = False Then
            Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Enabled = False
        End If

        If Chk_Conditions_Power_Settings_start_the_task.Checked = False Then
            Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Enabled = False
        End If

        ' The restart-count text box is governed by the restart-on-failure checkbox, together with
        ' the restart interval combo.
        If chk_Settings_If_the_task_fails_restart.Checked = False Then
            cbo_Settings_If_the_task_fails_restart_Time.Enabled = False
            txt_Conditions_restart_count_value.Enabled = False
        End If

        If chk_Settings_Stop_the_task_if_it_runs_longerthan.Checked = False Then
            cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.Enabled = False
        End If

        If chk_Settings_Delete_task_not_Scheduled.Checked = False Then
            cbo_Settings_Delete_task_not_Scheduled_value.Enabled = False
        End If
        ' The system-mode combo depends only on the wake-the-computer checkbox.
        If Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked = False Then
            Cbo_Conditions_System_Mode.Enabled = False
        End If
    End Sub
#End Region


#Region "Triggers And advanced Settings"


    ''' <summary>
    ''' This handler runs when the radio is cleared as well as when it is set, and it does not test
    ''' Checked. It hides the monthly and weekly groups but leaves the weekday group's own Visible
    ''' value as it was.
    ''' </summary>
    Private Sub rb_Triggers_One_Time_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Triggers_One_Time.CheckedChanged
        Try
            Grp_Triggers_Monthly.Visible = False
            Grp_Triggers_Weekly.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Daily reuses the weekly group for the recurrence interval, with "Days" as the unit. It hides
    ''' the weekday boxes, which are not used for a daily trigger.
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
    ''' Weekly shows the same group as Daily, but makes the weekday boxes visible and changes the
    ''' unit label to "weeks on : ".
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
    ''' Checking the day-of-month radio here raises the handler below, which enables the 31 day
    ''' boxes. Each time this handler fires, the monthly mode is reset to day-of-month.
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
    ''' This one handler serves both monthly radios and branches on whichever is checked; if neither
    ''' is checked, nothing changes. Day mode enables Day1 to Day31 and disables the ordinal boxes
    ''' (First to Fourth) and the weekday boxes (MMonday to MSunday). "On" mode does the reverse.
    ''' Disabled boxes keep their Checked values.
    ''' </summary>
    Private Sub rb_Triggers_Monthly_Day_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Triggers_Monthly_on.CheckedChanged, rb_Triggers_Monthly_Day.CheckedChanged
        Try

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
    ''' The delay combo box follows the delay checkbox directly, matching the rule applied at load
    ''' time.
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
    ''' All three repeat controls are enabled or disabled together. Enabling them does not clear
    ''' their values.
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

    ''' <summary>
    ''' The stop-after combo box follows its checkbox.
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
    ''' The expiry date and time pickers are switched as a pair, so an expiry can only be edited as
    ''' a whole.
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

#End Region


#Region "Conditions Form"

    ''' <summary>
    ''' Checking idle start also clears stop-if. If stop-if was checked, this raises its handler,
    ''' which then disables the restart checkbox. Unchecking idle start only disables its dependents
    ''' and does not change their values.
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
    ''' Enabling the restart checkbox also clears it, so restart always starts unchecked after
    ''' stop-if is turned on.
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
    ''' The battery-stop checkbox is usable only while the AC-power start condition is checked. Its
    ''' Checked value is kept when it is disabled.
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

#End Region

#Region "Settings Form"

    ''' <summary>
    ''' The restart interval and the count text box are toggled together, matching the load-time
    ''' rule for this checkbox.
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
    ''' The run-time limit combo box follows its checkbox.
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
    ''' The delete-after combo box follows its checkbox.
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

    ''' <summary>
    ''' The system-mode combo box is enabled only while waking the computer is checked, the same
    ''' rule applied at load time.
    ''' </summary>
    Private Sub Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.CheckedChanged
        Try
            If Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked = True Then
                Cbo_Conditions_System_Mode.Enabled = True
            Else
                Cbo_Conditions_System_Mode.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
