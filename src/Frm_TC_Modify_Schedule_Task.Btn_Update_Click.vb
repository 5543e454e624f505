' Handles the Update button of a form that edits a scheduled task. It reads the trigger, condition
' and setting controls and copies each choice onto the TaskScheduler object. In the same pass it
' builds a complete Task Scheduler XML document as one string. The XML is written as UTF-16 to a
' fixed file and registered with schtasks.exe under the task name, replacing any task of that
' name. Save_Task_Details_To_DB runs only after a zero exit code, followed by a success message
' and closing the form. GlobalVariable1's progress indicator is started first and ended on every
' exit path, and any exception is shown in a message box.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports Newtonsoft.Json
Imports PRISAREX_GRD
Imports PRISAREX_PF
Imports Mixpanel

Partial Public Class Frm_TC_Modify_Schedule_Task
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Control runs top to bottom in three stages. First come the checks (CheckVal and task name).
    ''' Then the controls are read, with TaskScheduler properties set and XML fragments built side
    ''' by side. Last, the file is written and registered, and the details are saved. Nested Try
    ''' blocks mean a failure in any stage ends the progress bar and reports the full exception text
    ''' instead of propagating out of the event handler.
    ''' </summary>
    Private Sub Btn_Update_Click(sender As Object, e As EventArgs) Handles Btn_Update.Click
        Try
            ' The progress bar starts before any check, so each branch below that leaves the
            ' method has to call EndProgressBar itself.
            GlobalVariable1.STartProgressBar()
            ' TCTemp is set to "Yes" even when the CheckVal branch below does nothing else.
            GlobalVariable1.TCTemp = "Yes"

            Try
                ' When CheckVal is 1, the click only ends the progress bar; nothing is read,
                ' written or registered.
                If GlobalVariable1.CheckVal = 1 Then
                    GlobalVariable1.EndProgressBar()

                Else
                    ' Both shared values are reset to 0 before the modification proceeds, so later
                    ' code reading GlobalVariable1 sees CheckVal 0 and Template_ID 0 after this
                    ' path.
                    GlobalVariable1.CheckVal = 0
                    GlobalVariable1.Template_ID = 0
                    tskName = txtTaskName.Text


                    tskDesc = txtTaskDesc.Text

                    Try
                        ' In Visual Basic, comparing a String to Nothing with = also matches the
                        ' empty string, so a blank text box takes this branch as well as a null
                        ' one.
                        If tskName = Nothing Then
                            ' processThread is closed before the message box, and focus is
                            ' returned to the name box so the user can type a name and click
                            ' again.
                            processThread.Close()
                            MessageBox.Show("Please Enter Task Name", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtTaskName.Focus()
                            GlobalVariable1.EndProgressBar()
                            Exit Sub
                        End If
                    Catch ex As Exception
                        GlobalVariable1.EndProgressBar()
                        MessageBox.Show("Please provide a correct input.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    ' Name, author and description come straight from the controls, and the author
                    ' is the same lblDomain text later written as both the XML Author and the
                    ' principal's UserId.
                    TaskScheduler.Name = txtTaskName.Text
                    TaskScheduler.Author = lblDomain.Text
                    TaskScheduler.Description = txtTaskDesc.Text
                    ' If no item is selected, SelectedValue is Nothing and ToString throws; that
                    ' exception is caught by the outer handler and shown as an error, so the task
                    ' is not registered.
                    TaskScheduler.TaskType = cbo_Triggers_Task_Type.SelectedValue.ToString()


                    'Advanced_Settings - Section
                    'Repeat every several times check box is checked


                    Dim Val As String = Nothing
                    ' Val, dval and tag_rep stay Nothing unless the repeat box is checked, and
                    ' tag_rep being Nothing is what the trigger builders later test to leave out
                    ' the Repetition block.
                    Dim dval As String = Nothing
                    Dim tag_rep As String = Nothing

                    If Chk_Triggers_Advanced_Settings_Repeat_task.Checked = True Then
                        TaskScheduler.Task_Repeat = True
                        ' Both combo values are expected to already be in the duration text form
                        ' the task XML accepts, since they are inserted unchanged into Interval
                        ' and Duration.
                        Val = cbo_Triggers_advanced_settings_repeat_time.SelectedValue.ToString()
                        dval = cbo_Triggers_advance_settings_repeat_duration.SelectedValue.ToString()
                        TaskScheduler.Task_Repeat_Value = Val
                        TaskScheduler.Task_Repeat_Duration = dval
                        ' An empty duration value leaves out the Duration element entirely;
                        ' otherwise it is written between Interval and StopAtDurationEnd.
                        If dval = "" Then


                            ' LCase on a Boolean turns True/False into "true"/"false", the
                            ' lowercase form the XML booleans need; for example a checked stop box
                            ' gives <StopAtDurationEnd>true</StopAtDurationEnd>.
                            tag_rep = "<Repetition>" & vbNewLine & "<Interval>" & Val & "</Interval>" & vbNewLine & "<StopAtDurationEnd>" & LCase(chk_triggers_advanced_settings_stop_repeat_task.Checked) & "</StopAtDurationEnd> " & vbNewLine & "</Repetition>"
                        Else
                            tag_rep = "<Repetition>" & vbNewLine & "<Interval>" & Val & "</Interval>" & vbNewLine & "<Duration>" & dval & "</Duration>" & vbNewLine & "<StopAtDurationEnd>" & LCase(chk_triggers_advanced_settings_stop_repeat_task.Checked) & "</StopAtDurationEnd> " & vbNewLine & "</Repetition>"
                        End If
                    Else
                        ' With repeat off, Val and dval are still Nothing here, so the stored
                        ' repeat value and duration are cleared rather than keeping earlier
                        ' values.
                        TaskScheduler.Task_Repeat = False
                        TaskScheduler.Task_Repeat_Value = Val
                        TaskScheduler.Task_Repeat_Duration = dval

                    End If


                    Try
                        If chk_triggers_advanced_settings_stop_repeat_task.Checked = True Then
                            ' This flag mirrors the same checkbox that feeds StopAtDurationEnd in
                            ' the Repetition fragment above.
                            TaskScheduler.After_Task_Repeat_Duration = True

                        Else
                            TaskScheduler.After_Task_Repeat_Duration = False

                        End If
                    Catch ex As Exception
                    End Try

                    Dim tag_rand As String = Nothing
                    Dim delayval As String = Nothing

                    ' The random-delay, trigger time-limit and expiry fragments each start with a
                    ' newline and stay Nothing when unchecked; concatenating Nothing in Visual
                    ' Basic adds nothing, so each trigger string can include all three
                    ' unconditionally.
                    If chk_Triggers_advanced_settings_Delay_task.Checked = True Then
                        TaskScheduler.Random_Delay = True
                        tag_rand = vbNewLine & "<RandomDelay>" & Cbo_Triggers_Advance_settings_Delay_Time.SelectedValue.ToString() & "</RandomDelay>"
                        delayval = Cbo_Triggers_Advance_settings_Delay_Time.SelectedValue.ToString()

                        TaskScheduler.Random_Delay_Value = delayval
                    Else
                        TaskScheduler.Random_Delay = False
                        ' delayval is still Nothing on this path, so the stored delay value is
                        ' cleared.
                        TaskScheduler.Random_Delay_Value = delayval
                    End If

                    Dim stoptaskval As String = Nothing
                    Dim tag_stop As String = Nothing
                    If chk_triggers_advanced_settings_stop_task.Checked = True Then
                        TaskScheduler.Trigger_Execution_TimeLimit_Status = True

                        ' This ExecutionTimeLimit sits inside the trigger element and is separate
                        ' from the task-level ExecutionTimeLimit written under Settings further
                        ' down.
                        tag_stop = vbNewLine & "<ExecutionTimeLimit>" & cbo_triggers_advanced_stop_task_time.SelectedValue.ToString() & "</ExecutionTimeLimit>"
                        stoptaskval = cbo_triggers_advanced_stop_task_time.SelectedValue.ToString()
                        TaskScheduler.Trigger_Execution_TimeLimit_Value = stoptaskval
                    Else
                        TaskScheduler.Trigger_Execution_TimeLimit_Status = False
                        ' stoptaskval is Nothing here, so the stored trigger time limit is cleared
                        ' when the box is unchecked.
                        TaskScheduler.Trigger_Execution_TimeLimit_Value = stoptaskval
                    End If

                    Dim Expdate As String = Nothing
                    Dim tag_end As String = Nothing
                    If chk_Triggers_advanced_settings_expire.Checked = True Then
                        TaskScheduler.EndBoundary_Status = True
                        ' The date and time come from two separate pickers: the date part of one
                        ' and the time part of the other are joined with "T" into the form
                        ' yyyy-MM-ddTHH:mm:ss, with no time zone suffix.
                        Expdate = DT_Triggers_Advanced_Settings_Expire_Date.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_Advanced_Settings_Expire_Time.Value.ToString("HH:mm:ss")
                        tag_end = vbNewLine & "<EndBoundary>" & DT_Triggers_Advanced_Settings_Expire_Date.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_Advanced_Settings_Expire_Time.Value.ToString("HH:mm:ss") & "</EndBoundary>"
                        TaskScheduler.EndBoundary_Value = Expdate

                    Else
                        TaskScheduler.EndBoundary_Status = False
                        ' Expdate is Nothing on this path, so the stored end boundary is cleared.
                        TaskScheduler.EndBoundary_Value = Expdate
                    End If

                    Try
                        ' Trigger_Enabled mirrors the checkbox also written, via LCase, into each
                        ' trigger's Enabled element.
                        If chk_Triggers_Advanced_Settings_Enabled.Checked = True Then

                            TaskScheduler.Trigger_Enabled = True
                        Else
                            TaskScheduler.Trigger_Enabled = False
                        End If

                    Catch ex As Exception
                    End Try
                    Try

                        ' Despite its name, Triggers accumulates the whole task document, from the
                        ' XML declaration to the closing Task tag; Task_Settings is not used
                        ' afterwards.
                        Dim Task_Settings As String = Nothing
                        Dim Triggers As String = Nothing
                        processThread.Show("Creating Scheduled Task... Please Wait")
                        ' The declaration says UTF-16, which matches the Encoding.Unicode writer
                        ' used when the file is saved; the root element uses the Task Scheduler
                        ' task namespace.
                        Triggers = "<?xml version=""1.0"" encoding=""UTF-16""?>" & vbNewLine & "<Task  xmlns=""http://schemas.microsoft.com/windows/2004/02/mit/task"" > <RegistrationInfo>" & vbNewLine & "<Author>" & lblDomain.Text & "</Author> " & vbNewLine & "</RegistrationInfo>" & vbNewLine & "<Triggers>"
                        ' StartBoundary is built with the same date-plus-time format as the
                        ' expiry, and the identical string is embedded in whichever trigger is
                        ' written below.
                        TaskScheduler.StartBoundary = DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss")
                        ' Exactly one trigger element is written. One-time produces a TimeTrigger,
                        ' while daily, weekly and monthly produce a CalendarTrigger. If none of
                        ' the four radios is checked, the Triggers element is left empty and
                        ' TriggerType keeps its previous value.
                        If rb_Triggers_One_Time.Checked = True Then
                            TaskScheduler.TriggerType = "OneTime"
                            ' The two branches differ only in whether the Repetition block goes
                            ' first inside the trigger; the optional fragments follow in a fixed
                            ' order after StartBoundary.
                            If tag_rep = Nothing Then

                                Triggers = Triggers & vbNewLine & "<TimeTrigger>" & vbNewLine & "<StartBoundary>" & DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss") & "</StartBoundary>" & tag_end & tag_stop & vbNewLine & "<Enabled>" & LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) & "</Enabled>" & tag_rand & vbNewLine & "</TimeTrigger>"
                            Else
                                Triggers = Triggers & vbNewLine & "<TimeTrigger>" & vbNewLine & tag_rep & vbNewLine & "<StartBoundary>" & DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss") & "</StartBoundary>" & tag_end & tag_stop & vbNewLine & "<Enabled>" & LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) & "</Enabled>" & tag_rand & vbNewLine & "</TimeTrigger>"
                            End If
                        ElseIf rb_Triggers_Daily.Checked = True Then
                            TaskScheduler.TriggerType = "Daily"
                            ' The same recur text box serves as the days interval for daily and
                            ' the weeks interval for weekly, and is stored and written as typed.
                            TaskScheduler.Recur_value = txt_Triggers_OneTime_Recur_Days_Value.Text
                            If tag_rep = Nothing Then

                                Triggers = Triggers & vbNewLine & "<CalendarTrigger>" & vbNewLine & "<StartBoundary>" & DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss") & "</StartBoundary>" & tag_end & tag_stop & vbNewLine & "<Enabled>" & LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) & "</Enabled>" & tag_rand & vbNewLine & "<ScheduleByDay>" & vbNewLine & "<DaysInterval>" & txt_Triggers_OneTime_Recur_Days_Value.Text & "</DaysInterval>" & vbNewLine & "</ScheduleByDay>" & vbNewLine & "</CalendarTrigger>"
                            Else

                                Triggers = Triggers & vbNewLine & "<CalendarTrigger>" & vbNewLine & tag_rep & vbNewLine & "<StartBoundary>" & DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss") & "</StartBoundary>" & tag_end & tag_stop & vbNewLine & "<Enabled>" & LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) & "</Enabled>" & tag_rand & vbNewLine & "<ScheduleByDay>" & vbNewLine & "<DaysInterval>" & txt_Triggers_OneTime_Recur_Days_Value.Text & "</DaysInterval>" & vbNewLine & "</ScheduleByDay>" & vbNewLine & "</CalendarTrigger>"
                            End If
                        ElseIf rb_Triggers_Weekly.Checked = True Then
                            TaskScheduler.TriggerType = "Weekly"
                            TaskScheduler.Recur_value = txt_Triggers_OneTime_Recur_Days_Value.Text
                            If tag_rep = Nothing Then

                                ' This leaves ScheduleByWeek and DaysOfWeek open; the day tags and
                                ' the closing elements are appended after the seven day checks
                                ' below.
                                Triggers = Triggers & vbNewLine & "<CalendarTrigger>" & vbNewLine & "<StartBoundary>" & DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss") & "</StartBoundary>" & tag_end & tag_stop & vbNewLine & "<Enabled>" & LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) & "</Enabled>" & tag_rand & vbNewLine & "<ScheduleByWeek>" & vbNewLine & "<DaysOfWeek>"
                            Else

                                Triggers = Triggers & vbNewLine & "<CalendarTrigger>" & vbNewLine & tag_rep & vbNewLine & "<StartBoundary>" & DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss") & "</StartBoundary>" & tag_end & tag_stop & vbNewLine & "<Enabled>" & LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) & "</Enabled>" & tag_rand & vbNewLine & "<ScheduleByWeek>" & vbNewLine & "<DaysOfWeek>"
                            End If
                            ' Two parallel outputs are built: XML day tags for the checked days,
                            ' and seven comma-separated 0/1 flags in order Sunday to Saturday,
                            ' stored on TaskScheduler.
                            Dim wtag_daysOfWeek As String = Nothing
                            Dim wtag_daysOfWeek_values As String = Nothing
                            ' Sunday starts the flag string without a leading comma, and each
                            ' later day appends its flag plus a comma.
                            If RdoWeeklyEverySunday.Checked = True Then
                                wtag_daysOfWeek = wtag_daysOfWeek & "<Sunday />" & vbNewLine
                                wtag_daysOfWeek_values = "1,"
                            Else
                                wtag_daysOfWeek_values = "0,"
                            End If
                            If RdoWeeklyEveryMonday.Checked = True Then
                                wtag_daysOfWeek = wtag_daysOfWeek & "<Monday />" & vbNewLine
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "1,"
                            Else
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "0,"
                            End If
                            If RdoWeeklyEveryTuesday.Checked = True Then
                                wtag_daysOfWeek = wtag_daysOfWeek & "<Tuesday />" & vbNewLine
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "1,"
                            Else
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "0,"
                            End If
                            If RdoWeeklyEveryWednesday.Checked = True Then
                                wtag_daysOfWeek = wtag_daysOfWeek & "<Wednesday />" & vbNewLine
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "1,"
                            Else
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "0,"
                            End If
                            If RdoWeeklyEveryThursday.Checked = True Then
                                wtag_daysOfWeek = wtag_daysOfWeek & "<Thursday />" & vbNewLine
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "1,"
                            Else
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "0,"
                            End If
                            If RdoWeeklyEveryFriday.Checked = True Then
                                wtag_daysOfWeek = wtag_daysOfWeek & "<Friday />" & vbNewLine
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "1,"
                            Else
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "0,"
                            End If
                            If RdoWeeklyEverySaturday.Checked = True Then
                                wtag_daysOfWeek = wtag_daysOfWeek & "<Saturday />" & vbNewLine
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "1,"
                            Else
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values & "0,"
                            End If
                            Try

                                ' TrimEnd removes the trailing comma, so Monday and Friday checked
                                ' gives "0,1,0,0,0,1,0". With no day checked the flags are all
                                ' zero and DaysOfWeek is written empty.
                                wtag_daysOfWeek_values = wtag_daysOfWeek_values.TrimEnd(","c)
                            Catch ex As Exception

                            End Try
                            TaskScheduler.SCH_WeekDay_Names = wtag_daysOfWeek_values
                            ' Closes DaysOfWeek, adds WeeksInterval from the shared recur box,
                            ' then closes ScheduleByWeek and the CalendarTrigger opened above.
                            Triggers = Triggers & vbNewLine & wtag_daysOfWeek & "</DaysOfWeek>" & vbNewLine & "<WeeksInterval>" & txt_Triggers_OneTime_Recur_Days_Value.Text & "</WeeksInterval>" & vbNewLine & "</ScheduleByWeek>" & vbNewLine & "</CalendarTrigger>"
                        ElseIf rb_Triggers_Monthly.Checked = True Then
                            ' Recur_value is not set in the monthly branch, so it keeps whatever
                            ' value it held before.
                            TaskScheduler.TriggerType = "Monthly"
                            If tag_rep = Nothing Then

                                ' Unlike the other branches, this fragment leaves the
                                ' CalendarTrigger open so one of the two monthly schedule elements
                                ' can be added; it is closed after them.
                                Triggers = Triggers & vbNewLine & "<CalendarTrigger>" & vbNewLine & "<StartBoundary>" & DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss") & "</StartBoundary>" & tag_end & tag_stop & vbNewLine & "<Enabled>" & LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) & "</Enabled>" & tag_rand & vbNewLine
                            Else

                                Triggers = Triggers & vbNewLine & "<CalendarTrigger>" & vbNewLine & tag_rep & vbNewLine & "<StartBoundary>" & DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") & "T" & DT_Triggers_StartTime.Value.ToString("HH:mm:ss") & "</StartBoundary>" & tag_end & tag_stop & vbNewLine & "<Enabled>" & LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) & "</Enabled>" & tag_rand & vbNewLine
                            End If
                            ' Two monthly forms exist: by days of the month (ScheduleByMonth), or
                            ' by week-of-month and weekday (ScheduleByMonthDayOfWeek). If neither
                            ' radio is checked, the CalendarTrigger is closed with no schedule
                            ' element inside it.
                            If rb_Triggers_Monthly_Day.Checked = True Then
                                Triggers = Triggers & vbNewLine & "<ScheduleByMonth>" & vbNewLine & "<DaysOfMonth>"
                                Dim Day_values As String = Nothing
                                ' The helper's return value is inserted as-is between the
                                ' DaysOfMonth tags, so it has to be ready-made XML child elements.
                                Day_values = Get_Monthly_Day_Values()

                                Dim Month_Values As String = Nothing
                                Month_Values = Get_Monthly_Month_Values()

                                Dim Month_Values_Names As String = Nothing
                                ' The two Selected helpers produce the stored month-name and day
                                ' lists, separate from the XML fragments used in the document.
                                Month_Values_Names = Get_Monthly_MonthNames_Selected()

                                Dim Monthly_Day_Values_Names As String = Nothing
                                Monthly_Day_Values_Names = Get_Monthly_Day_Selected_List()

                                TaskScheduler.SCH_Month_Names = Month_Values_Names
                                TaskScheduler.SCH_Days = Monthly_Day_Values_Names
                                ' Closes DaysOfMonth, adds the Months fragment, then closes
                                ' ScheduleByMonth; the CalendarTrigger itself is closed after the
                                ' If.
                                Triggers = Triggers & vbNewLine & Day_values & "</DaysOfMonth>" & vbNewLine & "<Months>" & vbNewLine & Month_Values & "</Months>" & vbNewLine & "</ScheduleByMonth>"
                            ElseIf rb_Triggers_Monthly_on.Checked = True Then
                                ' This branch stores the selected month names and clears SCH_Days,
                                ' which only holds days of the month.
                                TaskScheduler.SCH_Month_Names = Get_Monthly_MonthNames_Selected()
                                TaskScheduler.SCH_Days = Nothing
                                ' Weeks, DaysOfWeek and Months are filled from the three helper
                                ' results in that order and then closed together in one
                                ' concatenation.
                                Triggers = Triggers & vbNewLine & "<ScheduleByMonthDayOfWeek>" & vbNewLine & "<Weeks>"
                                Dim Week_values As String = Nothing
                                Week_values = Get_Monthly_Week_Values()
                                Dim Month_Values As String = Nothing
                                Month_Values = Get_Monthly_Month_Values()
                                Dim WeekDays_Values As String = Nothing
                                WeekDays_Values = Get_Monthly_WeekDays_Values()
                                Triggers = Triggers & vbNewLine & Week_values & " </Weeks>" & vbNewLine & " <DaysOfWeek>" & vbNewLine & WeekDays_Values & "</DaysOfWeek>" & vbNewLine & " <Months>" & vbNewLine & Month_Values & "</Months>" & vbNewLine & "</ScheduleByMonthDayOfWeek>"
                            End If
                            ' Common closing tag for both monthly forms, closing the
                            ' CalendarTrigger opened at the start of this branch.
                            Triggers = Triggers & vbNewLine & "</CalendarTrigger>"
                        End If

                        ' Closes Triggers and writes a single principal with id "Author" and the
                        ' lblDomain text as UserId; the Actions element later refers back to that
                        ' id. It then opens Settings and finally an IdleSettings element, which is
                        ' closed in one of the two branches after the idle checks.
                        Triggers = Triggers & vbNewLine & "</Triggers>" & vbNewLine & "<Principals>" & vbNewLine & "<Principal id=""Author"">" & vbNewLine & "<UserId>" & lblDomain.Text & "</UserId>" & vbNewLine & "<LogonType>InteractiveToken</LogonType>" & vbNewLine & "<RunLevel>LeastPrivilege</RunLevel>" & vbNewLine & "</Principal>" & vbNewLine & "</Principals>" & vbNewLine & "<Settings>" & vbNewLine & "<MultipleInstancesPolicy>IgnoreNew</MultipleInstancesPolicy>" & vbNewLine & "<DisallowStartIfOnBatteries>" & LCase(Chk_Conditions_Power_Settings_start_the_task.Checked) & "</DisallowStartIfOnBatteries>" & vbNewLine & "<StopIfGoingOnBatteries>" & LCase(Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Checked) & "</StopIfGoingOnBatteries>" & vbNewLine & "<WakeToRun>" & LCase(Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked) & "</WakeToRun>" & "<IdleSettings>"

                        Try
                            ' The checkbox that fills DisallowStartIfOnBatteries in the XML is the
                            ' same one stored here as Computer_is_on_AC_Power.
                            If Chk_Conditions_Power_Settings_start_the_task.Checked = True Then
                                TaskScheduler.Computer_is_on_AC_Power = True
                            Else
                                TaskScheduler.Computer_is_on_AC_Power = False
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked = True Then
                                ' Wakeup_Mode takes the combo value when the wake box is checked
                                ' and is cleared otherwise. It is appended to Arguments in the
                                ' Actions block.
                                TaskScheduler.Wakeup_Mode = Cbo_Conditions_System_Mode.SelectedValue.ToString()
                            Else
                                TaskScheduler.Wakeup_Mode = Nothing
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Checked = True Then

                                ' Mirrors the StopIfGoingOnBatteries value already written into
                                ' the XML from the same checkbox.
                                TaskScheduler.Computer_is_on_Battery_Power = True
                            Else
                                TaskScheduler.Computer_is_on_Battery_Power = False
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked = True Then

                                ' Mirrors WakeToRun in the XML; the same checkbox also decides
                                ' Wakeup_Mode above.
                                TaskScheduler.Wake_the_Computer = True
                            Else
                                TaskScheduler.Wake_the_Computer = False
                            End If
                        Catch ex As Exception
                        End Try

                        ' Idle_Value and wait_Idle_Value stay Nothing unless idle start is
                        ' checked, so the else branch clears the stored idle values.
                        Dim Idle_Value As String = Nothing
                        Dim wait_Idle_Value As String = Nothing
                        Dim Task_Idle_Settings As String = Nothing
                        ' Duration and WaitTimeout are written only when idle start is checked.
                        ' Ceases_To_be_Idle and Restart_idle_resumes follow the idle checkboxes in
                        ' both cases.
                        If Chk_Conditions_Idle_Settings_Start_the_task.Checked = True Then
                            TaskScheduler.Idle_Status = True
                            ' Each idle element is written with a trailing newline so the two
                            ' lines can be followed directly by StopOnIdleEnd.
                            Task_Idle_Settings = Task_Idle_Settings & "<Duration>" & Cbo_Conditions_Idle_Settings_Start_the_task_Time.SelectedValue.ToString() & "</Duration>" & vbNewLine
                            Idle_Value = Cbo_Conditions_Idle_Settings_Start_the_task_Time.SelectedValue.ToString()
                            Task_Idle_Settings = Task_Idle_Settings & "<WaitTimeout>" & Cbo_Conditions_Idle_Settings_wait_idle_time.SelectedValue.ToString() & "</WaitTimeout>" & vbNewLine
                            wait_Idle_Value = Cbo_Conditions_Idle_Settings_wait_idle_time.SelectedValue.ToString()

                            TaskScheduler.Computer_Idle_Value = Idle_Value
                            TaskScheduler.Computer_Wait_Idle_Value = wait_Idle_Value
                            TaskScheduler.Ceases_To_be_Idle = Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked
                            TaskScheduler.Restart_idle_resumes = Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked
                        Else
                            TaskScheduler.Idle_Status = False
                            TaskScheduler.Computer_Idle_Value = Idle_Value
                            TaskScheduler.Computer_Wait_Idle_Value = wait_Idle_Value
                            TaskScheduler.Ceases_To_be_Idle = Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked
                            TaskScheduler.Restart_idle_resumes = Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked
                        End If
                        ' Task_Idle_Settings is non-empty only when idle start was checked, so
                        ' this chooses between writing Duration and WaitTimeout or only the two
                        ' idle booleans; both paths close the IdleSettings opened earlier.
                        If Task_Idle_Settings <> Nothing Then
                            Triggers = Triggers & vbNewLine & Task_Idle_Settings & "<StopOnIdleEnd>" & LCase(Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked) & "</StopOnIdleEnd>" & vbNewLine & "<RestartOnIdle>" & LCase(Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked) & "</RestartOnIdle></IdleSettings>"
                        Else
                            Triggers = Triggers & vbNewLine & "<StopOnIdleEnd>" & LCase(Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked) & "</StopOnIdleEnd>" & vbNewLine & "<RestartOnIdle>" & LCase(Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked) & "</RestartOnIdle></IdleSettings>"
                        End If
                        ' The task-level Enabled and Hidden are fixed at true and false, while the
                        ' trigger's own Enabled follows its checkbox. RunOnlyIfIdle follows the
                        ' same checkbox that controls the idle Duration and WaitTimeout.
                        Triggers = Triggers & vbNewLine & "<AllowStartOnDemand>" & LCase(chk_Settings_Allow_task_to_be_run_on_demand.Checked) & "</AllowStartOnDemand>" & vbNewLine & "<AllowHardTerminate>" & LCase(chk_Settings_force_it_to_stop.Checked) & "</AllowHardTerminate>" & vbNewLine & "<StartWhenAvailable>" & LCase(Chk_Settings_Run_task_as_soon_as_possible.Checked) & "</StartWhenAvailable>" & vbNewLine & "<Enabled>true</Enabled>" & vbNewLine & "<Hidden>false</Hidden>" & vbNewLine & "<RunOnlyIfIdle>" & LCase(Chk_Conditions_Idle_Settings_Start_the_task.Checked) & "</RunOnlyIfIdle>"

                        Try
                            If chk_Settings_Allow_task_to_be_run_on_demand.Checked = True Then
                                TaskScheduler.Allow_Demand = True
                            Else
                                TaskScheduler.Allow_Demand = False
                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If chk_Settings_force_it_to_stop.Checked = True Then
                                TaskScheduler.Allow_Hard_Terminate = True

                            Else
                                TaskScheduler.Allow_Hard_Terminate = False

                            End If
                        Catch ex As Exception
                        End Try
                        Try
                            If Chk_Settings_Run_task_as_soon_as_possible.Checked = True Then
                                TaskScheduler.Missed_Task_Run_As_Possible = True

                            Else
                                TaskScheduler.Missed_Task_Run_As_Possible = False

                            End If
                        Catch ex As Exception
                        End Try
                        Dim wrestart As String = Nothing
                        Dim wcount As String = Nothing

                        ' The RestartOnFailure block is written only when checked, with its
                        ' interval from the combo and its count taken as typed in the text box.
                        If chk_Settings_If_the_task_fails_restart.Checked = True Then

                            TaskScheduler.Task_Fails_Restart_every_Status = True
                            wrestart = cbo_Settings_If_the_task_fails_restart_Time.SelectedValue.ToString()
                            wcount = txt_Conditions_restart_count_value.Text
                            Triggers = Triggers & vbNewLine & "<RestartOnFailure>" & vbNewLine & "<Interval>" & wrestart & "</Interval>" & vbNewLine & "<Count>" & wcount & "</Count>" & vbNewLine & "</RestartOnFailure>"
                            TaskScheduler.Task_Fails_Restart_every_Time = wrestart
                            TaskScheduler.Task_Fails_Restart_every_Attempt = wcount
                        Else
                            TaskScheduler.Task_Fails_Restart_every_Status = False
                            ' wrestart and wcount are Nothing on this path, so the stored restart
                            ' time and attempt count are cleared.
                            TaskScheduler.Task_Fails_Restart_every_Time = wrestart
                            TaskScheduler.Task_Fails_Restart_every_Attempt = wcount
                        End If
                        Dim executiontimelimit As String = Nothing
                        If chk_Settings_Stop_the_task_if_it_runs_longerthan.Checked = True Then
                            TaskScheduler.Settings_Execution_Time_Limit_Status = True
                            executiontimelimit = cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.SelectedValue.ToString()
                        Else
                            ' When unchecked, the limit becomes PT0S, a zero ISO 8601 duration,
                            ' which the task XML uses for no time limit; the same string is also
                            ' stored on TaskScheduler.
                            executiontimelimit = "PT0S"
                            TaskScheduler.Settings_Execution_Time_Limit_Status = False
                        End If
                        ' This ExecutionTimeLimit is always written, unlike DeleteExpiredTaskAfter
                        ' below, which appears only when its box is checked.
                        Triggers = Triggers & vbNewLine & "<ExecutionTimeLimit>" & executiontimelimit & "</ExecutionTimeLimit>"
                        TaskScheduler.Settings_Execution_Time_Limit = executiontimelimit


                        Dim tag_Delete As String = Nothing
                        If chk_Settings_Delete_task_not_Scheduled.Checked = True Then
                            TaskScheduler.Delete_task_After_Status = True
                            tag_Delete = cbo_Settings_Delete_task_not_Scheduled_value.SelectedValue.ToString()
                            Triggers = Triggers & vbNewLine & "<DeleteExpiredTaskAfter>" & tag_Delete & "</DeleteExpiredTaskAfter>"
                            TaskScheduler.Delete_task_After_Value = tag_Delete
                        Else
                            TaskScheduler.Delete_task_After_Status = False
                            ' tag_Delete is still Nothing here, so the stored delete delay is
                            ' cleared.
                            TaskScheduler.Delete_task_After_Value = tag_Delete
                        End If


                        ' This stored policy matches the MultipleInstancesPolicy hard-coded in the
                        ' Settings XML, and Created_Date takes today's date with the time part set
                        ' to midnight.
                        TaskScheduler.Multiple_Instance_Option = "IgnoreNew"
                        TaskScheduler.Created_Date = Now.Date
                        TaskScheduler.Status = True
                        ' Closes Settings with a fixed priority of 7 and writes one Exec action
                        ' whose Context matches the principal id. The arguments are the Argument
                        ' field, a space, then Wakeup_Mode; when Wakeup_Mode is Nothing, Argument
                        ' is followed by just a trailing space.
                        Triggers = Triggers & vbNewLine & "<Priority>7</Priority>" & vbNewLine & "</Settings>" & vbNewLine & "<Actions Context=""Author"">" & vbNewLine & "<Exec>" & vbNewLine & "<Command>C:\ProgramData\PRISAREX\T_CAAT\TCAAT_Multi_Threading.exe</Command>" & vbNewLine & "<Arguments>" & Argument & " " & TaskScheduler.Wakeup_Mode & "</Arguments>" & vbNewLine & "</Exec>" & vbNewLine & "</Actions>" & vbNewLine & "</Task>"

                        Try
                            ' The stored action, program and arguments match the Exec element
                            ' above, except that the stored Arguments omit Wakeup_Mode.
                            TaskScheduler.Action = "Start a program"
                            TaskScheduler.Program_or_Script = "C:\ProgramData\PRISAREX\T_CAAT\TCAAT_Multi_Threading.exe"
                            TaskScheduler.Arguments = Argument
                        Catch ex As Exception
                        End Try

                        Dim wfilepath As String = Nothing
                        ' The same fixed file is reused on every update; its content is replaced
                        ' each time.
                        wfilepath = "C:\ProgramData\PRISAREX\T_CAAT\Scheduler.xml"
                        If Not File.Exists(wfilepath) Then
                            File.Create(wfilepath).Dispose()
                        End If

                        ' Passing False for append truncates the file, and Encoding.Unicode writes
                        ' UTF-16 with a byte order mark, matching the encoding named in the XML
                        ' declaration.
                        Using writer As StreamWriter = New StreamWriter(wfilepath, False, Encoding.Unicode)
                            writer.Write(Triggers)

                        End Using



                        Try
                            ' Double quotes are stripped from the task name so it cannot end the
                            ' quoted /tn argument early; for example, a"b becomes ab. /f makes
                            ' schtasks replace an existing task of that name, which is how the
                            ' modification takes effect.
                            Dim Str As String = "/create /xml """ & wfilepath & """ /tn """ & txtTaskName.Text.Replace("""", "") & """ /f"
                            Dim psi As New ProcessStartInfo("schtasks.exe", Str)
                            ' UseShellExecute must be False for CreateNoWindow to have any effect,
                            ' so no console window appears while schtasks runs.
                            psi.UseShellExecute = False
                            psi.CreateNoWindow = True
                            psi.WindowStyle = ProcessWindowStyle.Hidden
                            ' The method waits for schtasks and stops with an error when its exit
                            ' code is not zero, before any details are saved.
                            Using proc As Process = Process.Start(psi)
                                proc.WaitForExit()
                                If proc.ExitCode <> 0 Then
                                    Throw New Exception("Task registration returned exit code " & proc.ExitCode & ".")
                                End If
                            End Using

                            Try
                                ' Errors while saving are passed on, so no success message
                                ' appears when the details were not stored.
                                Save_Task_Details_To_DB()
                            Catch ex As Exception
                                Throw
                            End Try

                            ' Reached only after a zero exit code and a completed save, so the
                            ' success message reflects both the registration and the stored
                            ' details.
                            GlobalVariable1.EndProgressBar()

                            MessageBox.Show("Task Modified Successfully", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            ' Closing the form after success means a further change requires
                            ' reopening it; on any error the form stays open with its inputs
                            ' intact.
                            Me.Close()
                        Catch ex As Exception
                            ' Catches registration and save failures, including the exit-code
                            ' exception and errors rethrown from the save; ex.ToString shows the
                            ' type, message and stack trace.
                            Call GlobalVariable1.EndProgressBar()
                            MessageBox.Show("Error : " & ex.ToString(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Try
                    Catch ex As Exception
                        ' Catches failures while reading controls and building the XML, such as a
                        ' combo with no selection, before any file is written or task registered.
                        Call GlobalVariable1.EndProgressBar()
                        MessageBox.Show("Error : " & ex.ToString(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    End Try

                End If

            Catch ex As Exception
                ' Catches errors from the validation stage and anything else not handled by the
                ' inner blocks, so the progress bar is still ended.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Error : " & ex.ToString(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        Catch ex As Exception
            ' Outermost handler; it also covers the two calls made before the inner Try,
            ' STartProgressBar and the TCTemp assignment.
            Call GlobalVariable1.EndProgressBar()
            MessageBox.Show("Error : " & ex.ToString(), "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
