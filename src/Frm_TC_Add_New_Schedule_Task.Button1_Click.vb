' Handles the button that turns this form's trigger, condition and setting controls into a Windows
' Task Scheduler XML definition and registers it. After the task name is checked, the form hides
' and a function-selection dialog runs, which must leave a nonzero Template_ID. Each group of
' controls is then both copied into TaskScheduler properties and appended as XML elements to
' xmlData, strictly in order. The finished XML is written to a fixed file, schtasks.exe is
' launched on it, and Save_Task_Details_To_DB is called. Validation and error exits call
' EndProgressBar to close the progress indicator started at the top before showing a message box.
Imports System.IO
Imports Microsoft.Win32.TaskScheduler
Imports System.IO.IsolatedStorage
Imports System.Data.OleDb
Imports System.Xml
Imports System.Text
Imports System.Data.SqlClient
Imports System.Management
Imports System.Threading.Tasks
Imports System.Net.Http
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Frm_TC_Add_New_Schedule_Task
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the whole task definition in one pass, and xmlData is only ever appended to, so
    ''' moving a block changes the element order in the written XML. The nested Try blocks catch by
    ''' layer: each Catch shows ex.ToString for its own section.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Try
            ' The progress indicator starts before any validation, so each validation exit below
            ' must call EndProgressBar to undo it.
            STartProgressBar()
            ' Set before any check, so it stays "Yes" even when validation aborts.
            TCTemp = "Yes"
            Try

                Dim xmlData As String
                ' When CheckVal is 1 the handler does nothing more. Otherwise CheckVal is reset to
                ' 0 and a new task is built.
                If CheckVal = 1 Then
                Else
                    CheckVal = 0
                    Template_ID = 0
                    ' The same fixed prefix is used for tskName, TaskScheduler.Name and the
                    ' schtasks /tn argument, so all three must change together.
                    tskName = "TCAAT - " + txtTaskName.Text
                    tskDesc = txtTaskDesc.Text

                    Try
                        ' In VB, comparing a String to Nothing with = treats Nothing as an empty
                        ' string, so this catches an empty text box. A name of only spaces still
                        ' passes.
                        If txtTaskName.Text = Nothing Then
                            WINCER_PF.processThread.Close()
                            MessageBox.Show("Please Enter Task Name", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                            txtTaskName.Focus()
                            EndProgressBar()
                            Exit Sub
                        Else
                            ' True means the name is already taken. Any exception thrown by the
                            ' check lands in the Catch below, which aborts with a generic input
                            ' message.
                            If Validation_For_Task_Name() = True Then
                                WINCER_PF.processThread.Close()
                                MessageBox.Show("Task name already exists....", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                txtTaskName.Focus()
                                EndProgressBar()
                                Exit Sub
                            End If
                        End If
                    Catch ex As Exception
                        EndProgressBar()
                        MessageBox.Show("Please provide a correct input.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try

                    ' The form is hidden rather than closed, so its controls can still be read
                    ' after the dialog returns.
                    Me.Hide()
                    ' Cleared right before the dialog, so the check after ShowDialog only passes
                    ' if a template was set during it. The value later becomes the first program
                    ' argument of the task.
                    Template_ID = 0

                    Dim frm = New Frm_TC_AddFunctionsToScheduler
                    frm.ShowDialog()
                    ' Zero means the dialog produced no template. The form closes without writing
                    ' or registering anything.
                    If Template_ID = 0 Then
                        EndProgressBar()
                        MessageBox.Show("Task cannot be created. Please provide valid details....")
                        Close()
                        Exit Sub
                    End If

                    ' TaskScheduler properties mirror each choice alongside the XML. For most
                    ' unchecked options the flag is set to False and the value to Nothing, so
                    ' values from an earlier run are not carried over.
                    TaskScheduler.Name = "TCAAT - " + txtTaskName.Text
                    TaskScheduler.Author = lblDomain.Text
                    TaskScheduler.Description = txtTaskDesc.Text
                    ' SelectedValue.ToString throws if a combo has no selection. Such errors here
                    ' fall to the Catch paired with the second-level Try, which reports the
                    ' exception text.
                    TaskScheduler.TaskType = cbo_Triggers_Task_Type.SelectedValue.ToString
                    Dim repeattask As String = Nothing
                    Dim repeattaskVal As String = Nothing
                    Dim XMLVal As String = Nothing
                    ' The repetition fragment is kept in XMLVal and later placed first inside the
                    ' trigger element, ahead of StartBoundary. Interval and Duration are written
                    ' verbatim from the combo values, so those values must be valid scheduler
                    ' duration text.
                    If Chk_Triggers_Advanced_Settings_Repeat_task.Checked = True Then
                        TaskScheduler.Task_Repeat = True
                        repeattask = cbo_Triggers_advanced_settings_repeat_time.SelectedValue.ToString
                        repeattaskVal = cbo_Triggers_advance_settings_repeat_duration.SelectedValue.ToString
                        TaskScheduler.Task_Repeat_Value = repeattask
                        TaskScheduler.Task_Repeat_Duration = repeattaskVal
                        ' An empty duration value leaves out the Duration element. LCase on the
                        ' Boolean Checked gives the lowercase form that XML booleans need: True
                        ' becomes "True", then "true".
                        If repeattaskVal = "" Then
                            XMLVal = "<Repetition>" + vbNewLine + "<Interval>" + repeattask + "</Interval>" + vbNewLine + "<StopAtDurationEnd>" + LCase(chk_triggers_advanced_settings_stop_repeat_task.Checked) + "</StopAtDurationEnd> " + vbNewLine + "</Repetition>"
                        Else
                            XMLVal = "<Repetition>" + vbNewLine + "<Interval>" + repeattask + "</Interval>" + vbNewLine + "<Duration>" + repeattaskVal + "</Duration>" + vbNewLine + "<StopAtDurationEnd>" + LCase(chk_triggers_advanced_settings_stop_repeat_task.Checked) + "</StopAtDurationEnd> " + vbNewLine + "</Repetition>"
                        End If
                    Else
                        TaskScheduler.Task_Repeat = False
                        TaskScheduler.Task_Repeat_Value = repeattask
                        TaskScheduler.Task_Repeat_Duration = repeattaskVal
                    End If
                    Try
                        ' StopAtDurationEnd is written only when repetition is on, but
                        ' After_Task_Repeat_Duration records this checkbox either way.
                        If chk_triggers_advanced_settings_stop_repeat_task.Checked = True Then
                            TaskScheduler.After_Task_Repeat_Duration = True
                        Else
                            TaskScheduler.After_Task_Repeat_Duration = False
                        End If
                    Catch ex As Exception

                    End Try

                    Dim triggerdelaytask As String = Nothing
                    Dim triggerdelaytaskval As String = Nothing
                    ' Each optional trigger fragment starts with a newline or is left Nothing.
                    ' Concatenating a Nothing string adds nothing, so a disabled option simply
                    ' vanishes from the trigger XML.
                    If chk_Triggers_advanced_settings_Delay_task.Checked = True Then
                        TaskScheduler.Random_Delay = True
                        triggerdelaytask = "" + vbNewLine + "<RandomDelay>" + Cbo_Triggers_Advance_settings_Delay_Time.SelectedValue.ToString + "</RandomDelay>"
                        triggerdelaytaskval = Cbo_Triggers_Advance_settings_Delay_Time.SelectedValue.ToString
                        TaskScheduler.Random_Delay_Value = triggerdelaytaskval
                    Else
                        TaskScheduler.Random_Delay = False
                        TaskScheduler.Random_Delay_Value = triggerdelaytaskval
                    End If

                    Dim triggerstoptask As String = Nothing
                    Dim triggerstoptaskval As String = Nothing
                    ' This trigger-level ExecutionTimeLimit is separate from the one always
                    ' written in Settings further down, so both can be present.
                    If chk_triggers_advanced_settings_stop_task.Checked = True Then
                        TaskScheduler.Trigger_Execution_TimeLimit_Status = True
                        triggerstoptask = "" + vbNewLine + "<ExecutionTimeLimit>" + cbo_triggers_advanced_stop_task_time.SelectedValue.ToString + "</ExecutionTimeLimit>"
                        triggerstoptaskval = cbo_triggers_advanced_stop_task_time.SelectedValue.ToString
                        TaskScheduler.Trigger_Execution_TimeLimit_Value = triggerstoptaskval
                    Else
                        TaskScheduler.Trigger_Execution_TimeLimit_Status = False
                        TaskScheduler.Trigger_Execution_TimeLimit_Value = triggerstoptaskval
                    End If

                    Dim triggerexpiretask As String = Nothing
                    Dim triggerexpiretaskval As String = Nothing
                    If chk_Triggers_advanced_settings_expire.Checked = True Then
                        TaskScheduler.EndBoundary_Status = True
                        ' Joins the expiry date and time pickers into a local time with no offset.
                        ' HH is 24-hour, so a time of 6:45 PM gives the picker's yyyy-MM-dd, then
                        ' T18:45:00.
                        triggerexpiretask = "" + vbNewLine + "<EndBoundary>" + DT_Triggers_Advanced_Settings_Expire_Date.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_Advanced_Settings_Expire_Time.Value.ToString("HH:mm:ss") + "</EndBoundary>"
                        triggerexpiretaskval = DT_Triggers_Advanced_Settings_Expire_Date.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_Advanced_Settings_Expire_Time.Value.ToString("HH:mm:ss")
                        TaskScheduler.EndBoundary_Value = triggerexpiretaskval
                    Else
                        TaskScheduler.EndBoundary_Status = False
                        TaskScheduler.EndBoundary_Value = triggerexpiretaskval
                    End If
                    Try
                        If chk_Triggers_Advanced_Settings_Enabled.Checked = True Then
                            TaskScheduler.Trigger_Enabled = True
                        Else
                            TaskScheduler.Trigger_Enabled = False
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        Dim TaskSettings_Command As String = Nothing
                        ' Shows the wait message while the XML is built and the command runs.
                        WINCER_PF.processThread.Show("Creating Scheduled Task... Please Wait")

                        ' The Author element here and the UserId written later both take
                        ' lblDomain.Text, so that label must hold the account the task should run
                        ' under.
                        xmlData = "<?xml version=""1.0"" encoding=""UTF-16""?>" & vbNewLine & "<Task  xmlns=""http://schemas.microsoft.com/windows/2004/02/mit/task"" > <RegistrationInfo>" & vbNewLine & "<Author>" + lblDomain.Text + "</Author> " & vbNewLine & "</RegistrationInfo>" & vbNewLine & "<Triggers>"
                        TaskScheduler.StartBoundary = DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss")
                        ' At most one trigger element is produced, taken from the radio buttons in
                        ' the order one-time, daily, weekly, monthly. Inside it the elements
                        ' follow the schema's trigger sequence: Repetition, StartBoundary,
                        ' EndBoundary, ExecutionTimeLimit, Enabled, then RandomDelay and the
                        ' schedule block.
                        If rb_Triggers_One_Time.Checked = True Then
                            TaskScheduler.TriggerType = "OneTime"
                            ' XMLVal = Nothing is also true for an empty string. The two branches
                            ' differ only in whether the repetition fragment leads the trigger.
                            If XMLVal = Nothing Then
                                xmlData = xmlData + vbNewLine + "<TimeTrigger>" & vbNewLine & "<StartBoundary>" + DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss") + "</StartBoundary>" & triggerexpiretask & triggerstoptask & vbNewLine & "<Enabled>" + LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) + "</Enabled>" + triggerdelaytask & vbNewLine & "</TimeTrigger>"
                            Else
                                xmlData = xmlData + vbNewLine + "<TimeTrigger>" & vbNewLine & "" + XMLVal + vbNewLine & "<StartBoundary>" + DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss") + "</StartBoundary>" & triggerexpiretask & triggerstoptask & vbNewLine & "<Enabled>" + LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) + "</Enabled>" + triggerdelaytask & vbNewLine & "</TimeTrigger>"
                            End If

                        ElseIf rb_Triggers_Daily.Checked = True Then
                            TaskScheduler.TriggerType = "Daily"
                            ' Daily and weekly share txt_Triggers_OneTime_Recur_Days_Value. It
                            ' becomes DaysInterval here and WeeksInterval below, written as typed
                            ' with no numeric check.
                            TaskScheduler.Recur_value = txt_Triggers_OneTime_Recur_Days_Value.Text
                            If XMLVal = Nothing Then
                                xmlData = xmlData + vbNewLine + "<CalendarTrigger>" & vbNewLine & "<StartBoundary>" + DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss") + "</StartBoundary>" & triggerexpiretask & triggerstoptask & vbNewLine & "<Enabled>" + LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) + "</Enabled>" + triggerdelaytask & vbNewLine & "<ScheduleByDay>" & vbNewLine & "<DaysInterval>" + txt_Triggers_OneTime_Recur_Days_Value.Text + "</DaysInterval>" & vbNewLine & "</ScheduleByDay>" & vbNewLine & "</CalendarTrigger>"
                            Else
                                xmlData = xmlData + vbNewLine + "<CalendarTrigger>" & vbNewLine & "" + XMLVal + vbNewLine & "<StartBoundary>" + DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss") + "</StartBoundary>" & triggerexpiretask & triggerstoptask & vbNewLine & "<Enabled>" + LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) + "</Enabled>" + triggerdelaytask & vbNewLine & "<ScheduleByDay>" & vbNewLine & "<DaysInterval>" + txt_Triggers_OneTime_Recur_Days_Value.Text + "</DaysInterval>" & vbNewLine & "</ScheduleByDay>" & vbNewLine & "</CalendarTrigger>"
                            End If

                        ElseIf rb_Triggers_Weekly.Checked = True Then
                            TaskScheduler.TriggerType = "Weekly"
                            TaskScheduler.Recur_value = txt_Triggers_OneTime_Recur_Days_Value.Text
                            If XMLVal = Nothing Then
                                ' The weekly branch leaves DaysOfWeek open. The day elements and
                                ' the closing tags are appended after the day checks below.
                                xmlData = xmlData + vbNewLine + "<CalendarTrigger>" & vbNewLine & "<StartBoundary>" + DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss") + "</StartBoundary>" & triggerexpiretask & triggerstoptask & vbNewLine & "<Enabled>" + LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) + "</Enabled>" + triggerdelaytask & vbNewLine & "<ScheduleByWeek>" & vbNewLine & "<DaysOfWeek>"
                            Else
                                xmlData = xmlData + vbNewLine + "<CalendarTrigger>" & vbNewLine & "" + XMLVal + vbNewLine & "<StartBoundary>" + DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss") + "</StartBoundary>" & triggerexpiretask & triggerstoptask & vbNewLine & "<Enabled>" + LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) + "</Enabled>" + triggerdelaytask & vbNewLine & "<ScheduleByWeek>" & vbNewLine & "<DaysOfWeek>"
                            End If
                            ' Two parallel encodings are built. getdays gets one empty element per
                            ' checked day for the XML, and getdaysValue gets seven comma-separated
                            ' flags from Sunday to Saturday for storage. With Monday and Friday
                            ' checked, getdaysValue is "0,1,0,0,0,1,0," before the trim.
                            Dim getdays As String = Nothing
                            Dim getdaysValue As String = Nothing
                            ' Both Sunday branches assign getdaysValue, so the later days always
                            ' append to a non-Nothing string.
                            If RdoWeeklyEverySunday.Checked = True Then
                                getdays = getdays + "<Sunday />" + vbNewLine
                                getdaysValue = "1,"
                            Else
                                getdaysValue = "0,"
                            End If
                            If RdoWeeklyEveryMonday.Checked = True Then
                                getdays = getdays + "<Monday />" + vbNewLine
                                getdaysValue = getdaysValue + "1,"
                            Else
                                getdaysValue = getdaysValue + "0,"
                            End If
                            If RdoWeeklyEveryTuesday.Checked = True Then
                                getdays = getdays + "<Tuesday />" + vbNewLine
                                getdaysValue = getdaysValue + "1,"
                            Else
                                getdaysValue = getdaysValue + "0,"
                            End If
                            If RdoWeeklyEveryWednesday.Checked = True Then
                                getdays = getdays + "<Wednesday />" + vbNewLine
                                getdaysValue = getdaysValue + "1,"
                            Else
                                getdaysValue = getdaysValue + "0,"
                            End If
                            If RdoWeeklyEveryThursday.Checked = True Then
                                getdays = getdays + "<Thursday />" + vbNewLine
                                getdaysValue = getdaysValue + "1,"
                            Else
                                getdaysValue = getdaysValue + "0,"
                            End If
                            If RdoWeeklyEveryFriday.Checked = True Then
                                getdays = getdays + "<Friday />" + vbNewLine
                                getdaysValue = getdaysValue + "1,"
                            Else
                                getdaysValue = getdaysValue + "0,"
                            End If
                            If RdoWeeklyEverySaturday.Checked = True Then
                                getdays = getdays + "<Saturday />" + vbNewLine
                                getdaysValue = getdaysValue + "1,"
                            Else
                                getdaysValue = getdaysValue + "0,"
                            End If
                            Try
                                ' Drops the trailing comma, giving "0,1,0,0,0,1,0" in the example.
                                ' Exactly one trailing comma is ever present.
                                getdaysValue = getdaysValue.TrimEnd(","c)
                            Catch ex As Exception

                            End Try
                            TaskScheduler.SCH_WeekDay_Names = getdaysValue
                            ' With no day checked, getdays is Nothing and DaysOfWeek is written
                            ' empty.
                            xmlData = xmlData + vbNewLine + getdays + "</DaysOfWeek>" + vbNewLine + "<WeeksInterval>" + txt_Triggers_OneTime_Recur_Days_Value.Text + "</WeeksInterval>" & vbNewLine & "</ScheduleByWeek>" & vbNewLine & "</CalendarTrigger>"

                        ElseIf rb_Triggers_Monthly.Checked = True Then
                            ' Monthly writes the common trigger fields first, then one of two
                            ' schedule blocks. The closing CalendarTrigger tag after the inner If
                            ' serves both blocks. Recur_value is not set for monthly tasks.
                            TaskScheduler.TriggerType = "Monthly"

                            If XMLVal = Nothing Then
                                xmlData = xmlData + vbNewLine + "<CalendarTrigger>" & vbNewLine & "<StartBoundary>" + DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss") + "</StartBoundary>" & triggerexpiretask & triggerstoptask & vbNewLine & "<Enabled>" + LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) + "</Enabled>" + triggerdelaytask + vbNewLine
                            Else
                                xmlData = xmlData + vbNewLine + "<CalendarTrigger>" & vbNewLine & "" + XMLVal + vbNewLine & "<StartBoundary>" + DT_Triggers_StartDate.Value.ToString("yyyy-MM-dd") + "T" + DT_Triggers_StartTime.Value.ToString("HH:mm:ss") + "</StartBoundary>" & triggerexpiretask & triggerstoptask & vbNewLine & "<Enabled>" + LCase(chk_Triggers_Advanced_Settings_Enabled.Checked) + "</Enabled>" + triggerdelaytask + vbNewLine
                            End If
                            ' Day-of-month mode. Helper results are inserted between the opening
                            ' and closing tags as they are, so Get_Monthly_Day_Values and
                            ' Get_Monthly_Month_Values must return complete child elements. The
                            ' two Selected helpers supply the forms that are stored instead.
                            If rb_Triggers_Monthly_Day.Checked = True Then
                                xmlData = xmlData + vbNewLine + "<ScheduleByMonth>" & vbNewLine & "<DaysOfMonth>"
                                Dim triggerMonFrequency As String = Nothing
                                Dim triggerMonMonth As String = Nothing
                                Dim triggerMonMonthValue As String = Nothing
                                Dim triggerMonDayValue As String = Nothing
                                triggerMonFrequency = Get_Monthly_Day_Values()
                                triggerMonMonth = Get_Monthly_Month_Values()
                                triggerMonMonthValue = Get_Monthly_MonthNames_Selected()
                                triggerMonDayValue = Get_Monthly_Day_Selected_List()
                                TaskScheduler.SCH_Month_Names = triggerMonMonthValue
                                TaskScheduler.SCH_Days = triggerMonDayValue
                                xmlData = xmlData + vbNewLine + triggerMonFrequency + "</DaysOfMonth>" & vbNewLine & "<Months>" & vbNewLine & triggerMonMonth & "</Months>" & vbNewLine & "</ScheduleByMonth>"

                            ElseIf rb_Triggers_Monthly_on.Checked = True Then
                                ' Day-of-week-in-month mode. Weeks, DaysOfWeek and Months are
                                ' filled from helpers the same way, with Get_Monthly_Month_Values
                                ' shared with the other mode. No TaskScheduler month, day or week
                                ' fields are set here.
                                xmlData = xmlData + vbNewLine + "<ScheduleByMonthDayOfWeek>" & vbNewLine & "<Weeks>"
                                Dim triggerMonthDayFrequency As String = Nothing
                                Dim triggerMonthDayMonth As String = Nothing
                                Dim triggerMonthDay As String = Nothing
                                triggerMonthDayFrequency = Get_Monthly_Week_Values()
                                triggerMonthDayMonth = Get_Monthly_Month_Values()
                                triggerMonthDay = Get_Monthly_WeekDays_Values()
                                xmlData = xmlData + vbNewLine + triggerMonthDayFrequency + " </Weeks>" + vbNewLine + " <DaysOfWeek>" + vbNewLine + triggerMonthDay + "</DaysOfWeek>" + vbNewLine + " <Months>" + vbNewLine + triggerMonthDayMonth + "</Months>" & vbNewLine & "</ScheduleByMonthDayOfWeek>"
                            End If
                            xmlData = xmlData + vbNewLine + "</CalendarTrigger>"
                        End If
                        ' Closes Triggers and writes the principal and the start of Settings.
                        ' InteractiveToken with LeastPrivilege runs the task in the logged-on
                        ' user's session without elevation. The Principal id Author is the one the
                        ' Actions Context refers to at the end. IdleSettings is opened here and
                        ' closed by whichever idle branch runs below.
                        xmlData = xmlData + vbNewLine + "</Triggers>" & vbNewLine & "<Principals>" & vbNewLine & "<Principal id=""Author"">" & vbNewLine & "<UserId>" + lblDomain.Text + "</UserId>" & vbNewLine & "<LogonType>InteractiveToken</LogonType>" & vbNewLine & "<RunLevel>LeastPrivilege</RunLevel>" & vbNewLine & "</Principal>" & vbNewLine & "</Principals>" & vbNewLine & "<Settings>" & vbNewLine & "<MultipleInstancesPolicy>IgnoreNew</MultipleInstancesPolicy>" & vbNewLine & "<DisallowStartIfOnBatteries>" + LCase(Chk_Conditions_Power_Settings_start_the_task.Checked) + "</DisallowStartIfOnBatteries>" & vbNewLine & "<StopIfGoingOnBatteries>" + LCase(Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Checked) + "</StopIfGoingOnBatteries>" & vbNewLine & "<WakeToRun>" + LCase(Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked) + "</WakeToRun><IdleSettings>"

                        Try
                            ' This checkbox also drives DisallowStartIfOnBatteries in the XML, so
                            ' Computer_is_on_AC_Power records the same choice.
                            If Chk_Conditions_Power_Settings_start_the_task.Checked = True Then
                                TaskScheduler.Computer_is_on_AC_Power = True
                            Else
                                TaskScheduler.Computer_is_on_AC_Power = False
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' Wakeup_Mode is assigned only when waking is enabled. Otherwise it
                            ' keeps whatever it already holds, and that value is still appended to
                            ' the Arguments element.
                            If Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked = True Then
                                TaskScheduler.Wakeup_Mode = Cbo_Conditions_System_Mode.SelectedValue.ToString
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            If Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Checked = True Then
                                TaskScheduler.Computer_is_on_Battery_Power = True
                            Else
                                TaskScheduler.Computer_is_on_Battery_Power = False
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            If Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked = True Then
                                TaskScheduler.Wake_the_Computer = True
                            Else
                                TaskScheduler.Wake_the_Computer = False
                            End If

                        Catch ex As Exception

                        End Try

                        ' The idle Duration and WaitTimeout are written only when "start the task
                        ' if idle" is checked. StopOnIdleEnd and RestartOnIdle are written either
                        ' way, and both checkbox states are stored even when idle mode is off.
                        Dim idlestatus As String = Nothing
                        Dim idlestatusval As String = Nothing
                        Dim waittime As String = Nothing
                        If Chk_Conditions_Idle_Settings_Start_the_task.Checked = True Then
                            TaskScheduler.Idle_Status = True
                            idlestatus = idlestatus + "<Duration>" + Cbo_Conditions_Idle_Settings_Start_the_task_Time.SelectedValue.ToString + "</Duration>" + vbNewLine
                            idlestatusval = Cbo_Conditions_Idle_Settings_Start_the_task_Time.SelectedValue.ToString
                            idlestatus = idlestatus + "<WaitTimeout>" + Cbo_Conditions_Idle_Settings_wait_idle_time.SelectedValue.ToString + "</WaitTimeout>" + vbNewLine
                            waittime = Cbo_Conditions_Idle_Settings_wait_idle_time.SelectedValue.ToString
                            TaskScheduler.Computer_Idle_Value = idlestatusval
                            TaskScheduler.Computer_Wait_Idle_Value = waittime
                            TaskScheduler.Ceases_To_be_Idle = Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked
                            TaskScheduler.Restart_idle_resumes = Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked
                        Else
                            TaskScheduler.Idle_Status = False
                            TaskScheduler.Computer_Idle_Value = idlestatusval
                            TaskScheduler.Computer_Wait_Idle_Value = waittime
                            TaskScheduler.Ceases_To_be_Idle = Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked
                            TaskScheduler.Restart_idle_resumes = Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked
                        End If
                        ' <> Nothing is False for both Nothing and an empty string, so the
                        ' Duration/WaitTimeout pair is emitted only once it has been built.
                        If idlestatus <> Nothing Then
                            xmlData = xmlData + vbNewLine + idlestatus + "<StopOnIdleEnd>" + LCase(Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked) + "</StopOnIdleEnd>" + vbNewLine + "<RestartOnIdle>" + LCase(Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked) + "</RestartOnIdle></IdleSettings>"
                        Else
                            xmlData = xmlData + vbNewLine + "<StopOnIdleEnd>" + LCase(Chk_Conditions_Idle_Settings_Stop_if_the_computer.Checked) + "</StopOnIdleEnd>" + vbNewLine + "<RestartOnIdle>" + LCase(Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Checked) + "</RestartOnIdle></IdleSettings>"
                        End If
                        ' Settings Enabled and Hidden are fixed at true and false. RunOnlyIfIdle
                        ' follows the same idle checkbox that controls Duration and WaitTimeout
                        ' above.
                        xmlData = xmlData + vbNewLine + "<AllowStartOnDemand>" + LCase(chk_Settings_Allow_task_to_be_run_on_demand.Checked) + "</AllowStartOnDemand>" + vbNewLine + "<AllowHardTerminate>" + LCase(chk_Settings_force_it_to_stop.Checked) + "</AllowHardTerminate>" + vbNewLine + "<StartWhenAvailable>" + LCase(Chk_Settings_Run_task_as_soon_as_possible.Checked) + "</StartWhenAvailable>" + vbNewLine + "<Enabled>true</Enabled>" + vbNewLine + "<Hidden>false</Hidden>" + vbNewLine + "<RunOnlyIfIdle>" + LCase(Chk_Conditions_Idle_Settings_Start_the_task.Checked) + "</RunOnlyIfIdle>"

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
                        Dim idletask As String = Nothing
                        Dim idletaskattempt As String = Nothing
                        ' idletask holds the restart interval and idletaskattempt the retry count,
                        ' and both are copied verbatim into RestartOnFailure. When the box is off,
                        ' the element is left out and both stored values are Nothing.
                        If chk_Settings_If_the_task_fails_restart.Checked = True Then
                            TaskScheduler.Task_Fails_Restart_every_Status = True
                            idletask = cbo_Settings_If_the_task_fails_restart_Time.SelectedValue.ToString
                            idletaskattempt = txt_Conditions_restart_count_value.Text
                            xmlData = xmlData + vbNewLine + "<RestartOnFailure>" + vbNewLine + "<Interval>" + idletask + "</Interval>" + vbNewLine + "<Count>" + idletaskattempt + "</Count>" + vbNewLine + "</RestartOnFailure>"
                            TaskScheduler.Task_Fails_Restart_every_Time = idletask
                            TaskScheduler.Task_Fails_Restart_every_Attempt = idletaskattempt
                        Else
                            TaskScheduler.Task_Fails_Restart_every_Status = False
                            TaskScheduler.Task_Fails_Restart_every_Time = idletask
                            TaskScheduler.Task_Fails_Restart_every_Attempt = idletaskattempt

                        End If

                        Dim stoptask As String = Nothing
                        ' Settings ExecutionTimeLimit is always written. PT0S is a zero ISO 8601
                        ' duration, which Task Scheduler reads as no time limit, and the same
                        ' string is stored in Settings_Execution_Time_Limit.
                        If chk_Settings_Stop_the_task_if_it_runs_longerthan.Checked = True Then
                            TaskScheduler.Settings_Execution_Time_Limit_Status = True
                            stoptask = cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.SelectedValue.ToString
                        Else
                            stoptask = "PT0S"
                            TaskScheduler.Settings_Execution_Time_Limit_Status = False
                        End If
                        xmlData = xmlData + vbNewLine + "<ExecutionTimeLimit>" + stoptask + "</ExecutionTimeLimit>"
                        TaskScheduler.Settings_Execution_Time_Limit = stoptask

                        Dim deletetask As String = Nothing
                        If chk_Settings_Delete_task_not_Scheduled.Checked = True Then
                            TaskScheduler.Delete_task_After_Status = True
                            deletetask = cbo_Settings_Delete_task_not_Scheduled_value.SelectedValue.ToString
                            xmlData = xmlData + vbNewLine + "<DeleteExpiredTaskAfter>" + deletetask + "</DeleteExpiredTaskAfter>"
                            TaskScheduler.Delete_task_After_Value = deletetask
                        Else
                            TaskScheduler.Delete_task_After_Status = False
                            TaskScheduler.Delete_task_After_Value = deletetask
                        End If
                        ' IgnoreNew matches the MultipleInstancesPolicy already written to the
                        ' XML. Created_Date uses Now.Date, so its time of day is midnight.
                        TaskScheduler.Multiple_Instance_Option = "IgnoreNew"
                        TaskScheduler.Created_Date = Now.Date
                        TaskScheduler.Status = True
                        ' Priority 7 is the scheduler's normal default. The action runs a fixed
                        ' executable with Arguments of Template_ID, a space and Wakeup_Mode:
                        ' template 12 with mode text M gives "12 M". A Nothing mode leaves "12 "
                        ' with a trailing space.
                        xmlData = xmlData + vbNewLine + "<Priority>7</Priority>" + vbNewLine + "</Settings>" + vbNewLine + "<Actions Context=""Author"">" + vbNewLine + "<Exec>" + vbNewLine + "<Command>C:\ProgramData\WINCER\T_CAAT\TCAAT_Multi_Threading.exe</Command>" + vbNewLine + "<Arguments>" + CStr(Template_ID) + " " + TaskScheduler.Wakeup_Mode + "</Arguments>" + vbNewLine + "</Exec>" + vbNewLine + "</Actions>" + vbNewLine + "</Task>"
                        Try
                            TaskScheduler.Action = "Start a program"
                            TaskScheduler.Program_or_Script = "C:\ProgramData\WINCER\T_CAAT\TCAAT_Multi_Threading.exe"
                            ' The stored Arguments holds only Template_ID, without the wake mode
                            ' that the XML carries.
                            TaskScheduler.Arguments = CStr(Template_ID)
                        Catch ex As Exception

                        End Try

                        ' The same file is overwritten on every run. Encoding.Unicode writes
                        ' UTF-16 with a byte-order mark, so the actual encoding agrees with the
                        ' one the XML declaration names.
                        Dim strFile As String = Nothing
                        strFile = "C:\ProgramData\WINCER\T_CAAT\Scheduler.xml"
                        If File.Exists(strFile) = False Then
                            File.Create(strFile).Close()
                        End If
                        Using outfile As StreamWriter = New StreamWriter(strFile, False, Encoding.Unicode)
                            outfile.Write(xmlData)
                        End Using
                        Try
                            tskName = "TCAAT - " + txtTaskName.Text
                            Dim strCmdText As String
                            ' Double quotes are removed from the name only in the command, so the
                            ' quoted /tn argument cannot be split. tskName and TaskScheduler.Name
                            ' keep the name as typed.
                            strCmdText = "schtasks.exe /create /tn """ + "TCAAT - " + txtTaskName.Text.Replace("""", "") + """ /xml """ + strFile + """  "
                            ' With Wait set to False, Shell returns at once and does not report
                            ' whether schtasks succeeded. The database save and the success
                            ' message follow regardless of the registration result.
                            Shell(strCmdText, AppWinStyle.Hide, False, -1)
                            Try
                                ' Errors while saving to the database are passed on to the
                                ' handler below, which reports them.
                                Save_Task_Details_To_DB()
                            Catch ex As Exception
                                Throw
                            End Try
                            ' Reached only when the save did not throw.
                            EndProgressBar()
                            MessageBox.Show("Task Created Successfully", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Catch ex As Exception
                            ' Catches the rethrown save error as well as failures from Shell, and
                            ' shows the full exception text.
                            EndProgressBar()
                            MessageBox.Show("Error : " + ex.ToString, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End Try


                    Catch ex As Exception
                        ' Catches failures while building or writing the XML, such as a combo with
                        ' no selected value or an I/O error on the file.
                        EndProgressBar()
                        MessageBox.Show("Error : " + ex.ToString, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try
                End If

            Catch ex As Exception
                ' Covers the name check, the dialog and the trigger-settings code before the XML
                ' build, for example a missing SelectedValue in the repeat, delay, stop or expiry
                ' combos.
                EndProgressBar()
                MessageBox.Show("Error : " + ex.ToString, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
            ' Outermost guard. It is reached only by exceptions from STartProgressBar, the TCTemp
            ' assignment, or the inner Catch blocks themselves, since everything else sits inside
            ' the inner Try.
            EndProgressBar()
            MessageBox.Show("Error : " + ex.ToString, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
