' Writes an edited scheduled task back to one row of an Access table and turns the form's
' monthly-schedule checkboxes into the strings that describe the schedule. Save_Task_Details_To_DB
' reads every column value from the TaskScheduler object, plus the author from lblDomain, and
' updates the row whose SL_NO equals Task_ID. The builder functions read checkbox states only at
' the moment they are called, so they reflect whatever is ticked then. Each builder returns one of
' two shapes: an element fragment with one line per ticked box, or a comma-separated list of 0/1
' flags with one entry per box.
Imports System.Data.OleDb

Partial Public Class Frm_TC_Modify_Schedule_Task
    Inherits System.Windows.Forms.Form

#Region "Database-Update Task Scheduler Information"
    Private Sub Save_Task_Details_To_DB()
        ' Any exception, from opening the database or from the update, is passed on to the
        ' caller, which reports it.
        Try
            ' The database file is always Prisarex.mdb under the PRISAREX\eCAAT folder inside
            ' GlobalVariable1.pfFolderPath.
            Dim prisarex_path As String = GlobalVariable1.pfFolderPath & "\PRISAREX\eCAAT"
            ' Open needs the ACE 12.0 OLE DB provider installed with the same bitness as the
            ' running process. Without it, Open throws and the failure is passed on.
            Dim APP_path As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & prisarex_path & "\Prisarex.mdb;Jet OLEDB:Database Password=" & ";"
            ' Starts as Nothing and is replaced by the full parameterised statement below; no user
            ' text is concatenated into the SQL itself.
            Dim query_task_update As String = Nothing


            ' OleDb binds ? placeholders by position, not by the names given to AddWithValue, so
            ' the parameters below must be added in exactly this column order. There are 45 SET
            ' columns plus the SL_NO key, for 46 placeholders and 46 parameters. Adding, removing
            ' or reordering a column here requires the same change in the parameter list.
            query_task_update = "Update [Task_Schedular] set [TaskName]=?" &
                                ",[Author]=?" &
                                ",[Description]=?" &
                                ",[TaskType]=?" &
                                ",[TriggerType]=?" &
                                ",[StartBoundary]=?" &
                                ",[Recur_value]=?" &
                                ",[SCH_WeekDay_Names]=?" &
                                ",[SCH_Month_Names]=?" &
                                ",[SCH_Days]=?" &
                                ",[Random_Delay]=?" &
                                ",[Random_Delay_Value]=?" &
                                ",[Task_Repeat]=?" &
                                ",[Task_Repeat_Value]=?" &
                                ",[Task_Repeat_Duration]=?" &
                                ",[After_Task_Repeat_Duration]=?" &
                                ",[Trigger_Execution_TimeLimit_Status]=?" &
                                ",[Trigger_Execution_TimeLimit_Value]=?" &
                                ",[EndBoundary_Status]=?" &
                                ",[EndBoundary_Value]=?" &
                                ",[Trigger_Enabled]=?" &
                                ",[Actions]=?" &
                                ",[Program_or_Script]=?" &
                                ",[Arguments]=?" &
                                ",[Idle_Status]=?" &
                                ",[Computer_Idle_Value]=?" &
                                ",[Computer_Wait_Idle_Value]=?" &
                                ",[Ceases_To_be_Idle]=?" &
                                ",[Restart_idle_resumes]=?" &
                                ",[Computer_is_on_AC_Power]=?" &
                                ",[Computer_is_on_Battery_Power]=?" &
                                ",[Wake_the_Computer]=?" &
                                ",[Allow_Demand]=?" &
                                ",[Missed_Task_Run_As_Possible]=?" &
                                ",[Task_Fails_Restart_every_Status]=?" &
                                ",[Task_Fails_Restart_every_Time]=?" &
                                ",[Task_Fails_Restart_every_Attempt]=?" &
                                ",[Settings_Execution_Time_Limit_Status]=?" &
                                ",[Settings_Execution_Time_Limit]=?" &
                                ",[Allow_Hard_Terminate]=?" &
                                ",[Delete_task_After_Status]=?" &
                                ",[Delete_task_After_Value]=?" &
                                ", [Multiple_Instance_Option]=?" &
                                ",[Status]=?" &
                                ",[Wakeup_Mode]=?" &
                                " where [SL_NO]= ? "

            ' The Using blocks dispose the command and connection even when Open, parameter
            ' binding or the update throws.
            Using cnSQLtrace_Task_Details As New OleDbConnection(APP_path)
                cnSQLtrace_Task_Details.Open()
                Using cmSQLtrace_Task_Details As New OleDbCommand
                    cmSQLtrace_Task_Details.CommandText = query_task_update
                    cmSQLtrace_Task_Details.Connection = cnSQLtrace_Task_Details
                    ' Each parameter name mirrors its column for readability only; a mismatch such
                    ' as @Actions being fed from TaskScheduler.Action does not matter because
                    ' position decides the binding.
                    With cmSQLtrace_Task_Details.Parameters
                        ' If(value, "") sends an empty string whenever the property is Nothing, so
                        ' every text column receives a value instead of a missing parameter.
                        .AddWithValue("@TaskName", If(TaskScheduler.Name, ""))
                        .AddWithValue("@Author", If(lblDomain.Text, ""))
                        .AddWithValue("@Description", If(TaskScheduler.Description, ""))
                        .AddWithValue("@TaskType", If(TaskScheduler.TaskType, ""))
                        .AddWithValue("@TriggerType", If(TaskScheduler.TriggerType, ""))
                        .AddWithValue("@StartBoundary", If(TaskScheduler.StartBoundary, ""))
                        .AddWithValue("@Recur_value", If(TaskScheduler.Recur_value, ""))
                        .AddWithValue("@SCH_WeekDay_Names", If(TaskScheduler.SCH_WeekDay_Names, ""))
                        .AddWithValue("@SCH_Month_Names", If(TaskScheduler.SCH_Month_Names, ""))
                        .AddWithValue("@SCH_Days", If(TaskScheduler.SCH_Days, ""))
                        ' Values added without the If fallback are passed as they are, and
                        ' AddWithValue infers each parameter's OleDb type from the value's runtime
                        ' type.
                        .AddWithValue("@Random_Delay", TaskScheduler.Random_Delay)
                        .AddWithValue("@Random_Delay_Value", If(TaskScheduler.Random_Delay_Value, ""))
                        .AddWithValue("@Task_Repeat", TaskScheduler.Task_Repeat)
                        .AddWithValue("@Task_Repeat_Value", If(TaskScheduler.Task_Repeat_Value, ""))
                        .AddWithValue("@Task_Repeat_Duration", If(TaskScheduler.Task_Repeat_Duration, ""))
                        .AddWithValue("@After_Task_Repeat_Duration", TaskScheduler.After_Task_Repeat_Duration)
                        .AddWithValue("@Trigger_Execution_TimeLimit_Status", TaskScheduler.Trigger_Execution_TimeLimit_Status)
                        .AddWithValue("@Trigger_Execution_TimeLimit_Value", If(TaskScheduler.Trigger_Execution_TimeLimit_Value, ""))
                        .AddWithValue("@EndBoundary_Status", TaskScheduler.EndBoundary_Status)
                        .AddWithValue("@EndBoundary_Value", If(TaskScheduler.EndBoundary_Value, ""))
                        .AddWithValue("@Trigger_Enabled", TaskScheduler.Trigger_Enabled)
                        .AddWithValue("@Actions", If(TaskScheduler.Action, ""))
                        .AddWithValue("@Program_or_Script", If(TaskScheduler.Program_or_Script, ""))
                        .AddWithValue("@Arguments", If(TaskScheduler.Arguments, ""))
                        .AddWithValue("@Idle_Status", TaskScheduler.Idle_Status)
                        .AddWithValue("@Computer_Idle_Value", If(TaskScheduler.Computer_Idle_Value, ""))
                        .AddWithValue("@Computer_Wait_Idle_Value", If(TaskScheduler.Computer_Wait_Idle_Value, ""))
                        .AddWithValue("@Ceases_To_be_Idle", TaskScheduler.Ceases_To_be_Idle)
                        .AddWithValue("@Restart_idle_resumes", TaskScheduler.Restart_idle_resumes)
                        .AddWithValue("@Computer_is_on_AC_Power", TaskScheduler.Computer_is_on_AC_Power)
                        .AddWithValue("@Computer_is_on_Battery_Power", TaskScheduler.Computer_is_on_Battery_Power)
                        .AddWithValue("@Wake_the_Computer", TaskScheduler.Wake_the_Computer)
                        .AddWithValue("@Allow_Demand", TaskScheduler.Allow_Demand)
                        .AddWithValue("@Missed_Task_Run_As_Possible", TaskScheduler.Missed_Task_Run_As_Possible)
                        .AddWithValue("@Task_Fails_Restart_every_Status", TaskScheduler.Task_Fails_Restart_every_Status)
                        .AddWithValue("@Task_Fails_Restart_every_Time", If(TaskScheduler.Task_Fails_Restart_every_Time, ""))
                        .AddWithValue("@Task_Fails_Restart_every_Attempt", If(TaskScheduler.Task_Fails_Restart_every_Attempt, ""))
                        .AddWithValue("@Settings_Execution_Time_Limit_Status", TaskScheduler.Settings_Execution_Time_Limit_Status)
                        .AddWithValue("@Settings_Execution_Time_Limit", If(TaskScheduler.Settings_Execution_Time_Limit, ""))
                        .AddWithValue("@Allow_Hard_Terminate", TaskScheduler.Allow_Hard_Terminate)
                        .AddWithValue("@Delete_task_After_Status", TaskScheduler.Delete_task_After_Status)
                        .AddWithValue("@Delete_task_After_Value", If(TaskScheduler.Delete_task_After_Value, ""))
                        .AddWithValue("@Multiple_Instance_Option", If(TaskScheduler.Multiple_Instance_Option, ""))
                        .AddWithValue("@Status", TaskScheduler.Status)
                        .AddWithValue("@Wakeup_Mode", If(TaskScheduler.Wakeup_Mode, ""))
                        ' The key goes last because it fills the final placeholder in the WHERE
                        ' clause; the 45 values before it map one-to-one to the SET columns.
                        .AddWithValue("@SL_NO", Task_ID)
                    End With
                    ' The affected-row count is discarded, so a Task_ID that matches no row
                    ' completes without any error and changes nothing.
                    cmSQLtrace_Task_Details.ExecuteNonQuery()
                End Using
                ' Closing here is followed by disposal at End Using; both run on the success path
                ' only, while an exception relies on the Using disposal alone.
                cnSQLtrace_Task_Details.Close()
            End Using

        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace, unlike Throw
            ' ex, which would reset it.
            Throw
        End Try
    End Sub
#End Region


#Region "Modify Scheduler - Monthly Task - WeekDays Filters"
    ''' <summary>
    ''' Builds one self-closing weekday element per ticked weekday box, each followed by CRLF,
    ''' always in Sunday-to-Saturday order whatever the order of ticking. For example, Monday and
    ''' Friday ticked gives "&lt;Monday /&gt;" CRLF "&lt;Friday /&gt;" CRLF, with a trailing CRLF.
    ''' With no box ticked, temp is never assigned and the function returns Nothing rather than an
    ''' empty string.
    ''' </summary>
    Private Function Get_Monthly_WeekDays_Values() As String
        Get_Monthly_WeekDays_Values = Nothing
        Try
            ' Concatenating onto Nothing with += treats it as an empty string, so the first ticked
            ' box needs no special case.
            Dim temp As String = Nothing
            If MSunday.Checked Then temp += "<Sunday />" & vbCrLf
            If MMonday.Checked Then temp += "<Monday />" & vbCrLf
            If MTuesday.Checked Then temp += "<Tuesday />" & vbCrLf
            If MWednesday.Checked Then temp += "<Wednesday />" & vbCrLf
            If MThursday.Checked Then temp += "<Thursday />" & vbCrLf
            If MFriday.Checked Then temp += "<Friday />" & vbCrLf
            If MSaturday.Checked Then temp += "<Saturday />" & vbCrLf

            Get_Monthly_WeekDays_Values = temp
        Catch ex As Exception

        End Try
        ' Returns the function-name variable, which still holds Nothing if the Try block failed
        ' before the assignment.
        Return Get_Monthly_WeekDays_Values
    End Function
#End Region


#Region "Modify Scheduler - Monthly Task - Week Values Collection "
    ''' <summary>
    ''' Produces one numbered Week element per ticked box, covering weeks 1 to 4 only. For example,
    ''' First and Third ticked gives "&lt;Week&gt;1&lt;/Week&gt;" CRLF "&lt;Week&gt;3&lt;/Week&gt;"
    ''' CRLF. As with the weekday builder, no ticks yields Nothing and any exception is swallowed,
    ''' leaving Nothing.
    ''' </summary>
    Private Function Get_Monthly_Week_Values() As String
        Get_Monthly_Week_Values = Nothing
        Try
            Dim temp As String = Nothing
            If First.Checked Then temp += "<Week>1</Week>" & vbCrLf
            If Second.Checked Then temp += "<Week>2</Week>" & vbCrLf
            If Third.Checked Then temp += "<Week>3</Week>" & vbCrLf
            If Fourth.Checked Then temp += "<Week>4</Week>" & vbCrLf

            Get_Monthly_Week_Values = temp
        Catch ex As Exception

        End Try
        Return Get_Monthly_Week_Values
    End Function

#End Region

#Region "Modify Scheduler - Monthly Task - Months Collection "
    ''' <summary>
    ''' Emits a self-closing month element for each ticked month box, always in calendar order from
    ''' January to December, each followed by CRLF. For example, only January and December ticked
    ''' gives two lines. Nothing ticked returns Nothing.
    ''' </summary>
    Private Function Get_Monthly_Month_Values() As String
        Get_Monthly_Month_Values = Nothing
        Try
            Dim temp As String = Nothing
            If CheckBoxJan.Checked Then temp += "<January />" & vbCrLf
            If CheckBoxFeb.Checked Then temp += "<February />" & vbCrLf
            If CheckBoxMarch.Checked Then temp += "<March />" & vbCrLf
            If CheckBoxApril.Checked Then temp += "<April />" & vbCrLf
            If CheckBoxMay.Checked Then temp += "<May />" & vbCrLf
            If CheckBoxJune.Checked Then temp += "<June />" & vbCrLf
            If CheckBoxJuly.Checked Then temp += "<July />" & vbCrLf
            If CheckBoxAugust.Checked Then temp += "<August />" & vbCrLf
            If CheckBoxSeptember.Checked Then temp += "<September />" & vbCrLf
            If CheckBoxOctober.Checked Then temp += "<October />" & vbCrLf
            If CheckBoxNovember.Checked Then temp += "<November />" & vbCrLf
            If CheckBoxDecember.Checked Then temp += "<December />" & vbCrLf
            Get_Monthly_Month_Values = temp
        Catch ex As Exception

        End Try
        Return Get_Monthly_Month_Values
    End Function

#End Region

#Region "Modify Scheduler - Monthly Task - MonthNames Values Collection  "
    ''' <summary>
    ''' Encodes all twelve month boxes as a positional flag list, "1" for ticked and "0" for not, so
    ''' the result always has exactly 12 entries even when nothing is ticked. For example, January
    ''' and March ticked gives "1,0,1,0,0,0,0,0,0,0,0,0", and no ticks gives twelve zeros.
    ''' </summary>
    Private Function Get_Monthly_MonthNames_Selected() As String
        Get_Monthly_MonthNames_Selected = Nothing
        Try
            Dim temp As String = Nothing
            ' The January line assigns with = rather than appending, so the list always starts
            ' fresh with exactly one entry for January.
            If CheckBoxJan.Checked = True Then temp = "1," Else temp = "0,"
            If CheckBoxFeb.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxMarch.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxApril.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxMay.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxJune.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxJuly.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxAugust.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxSeptember.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxOctober.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxNovember.Checked = True Then temp += "1," Else temp += "0,"
            If CheckBoxDecember.Checked = True Then temp += "1," Else temp += "0,"

            Try
                ' Removes the single trailing comma left by the December entry; the string comma
                ' is converted to the Char that TrimEnd expects.
                temp = temp.TrimEnd(",")
            Catch ex As Exception

            End Try

            Get_Monthly_MonthNames_Selected = temp
        Catch ex As Exception

        End Try
        Return Get_Monthly_MonthNames_Selected
    End Function
#End Region

#Region "Modify Scheduler - Monthly Task - Days Collection "

    ''' <summary>
    ''' Builds one Day element per ticked day box from 1 to 31, in ascending day order, each
    ''' followed by CRLF. For example, days 1 and 15 ticked gives "&lt;Day&gt;1&lt;/Day&gt;" CRLF
    ''' "&lt;Day&gt;15&lt;/Day&gt;" CRLF. Whether a day exists in a given month is not checked here,
    ''' and no ticks returns Nothing.
    ''' </summary>
    Private Function Get_Monthly_Day_Values() As String
        Get_Monthly_Day_Values = Nothing

        Try

            Dim temp As String = Nothing
            If Day1.Checked Then temp += "<Day>1</Day>" & vbCrLf
            If Day2.Checked Then temp += "<Day>2</Day>" & vbCrLf
            If Day3.Checked Then temp += "<Day>3</Day>" & vbCrLf
            If Day4.Checked Then temp += "<Day>4</Day>" & vbCrLf
            If Day5.Checked Then temp += "<Day>5</Day>" & vbCrLf
            If Day6.Checked Then temp += "<Day>6</Day>" & vbCrLf
            If Day7.Checked Then temp += "<Day>7</Day>" & vbCrLf
            If Day8.Checked Then temp += "<Day>8</Day>" & vbCrLf
            If Day9.Checked Then temp += "<Day>9</Day>" & vbCrLf
            If Day10.Checked Then temp += "<Day>10</Day>" & vbCrLf
            If Day11.Checked Then temp += "<Day>11</Day>" & vbCrLf
            If Day12.Checked Then temp += "<Day>12</Day>" & vbCrLf
            If Day13.Checked Then temp += "<Day>13</Day>" & vbCrLf
            If Day14.Checked Then temp += "<Day>14</Day>" & vbCrLf
            If Day15.Checked Then temp += "<Day>15</Day>" & vbCrLf
            If Day16.Checked Then temp += "<Day>16</Day>" & vbCrLf
            If Day17.Checked Then temp += "<Day>17</Day>" & vbCrLf
            If Day18.Checked Then temp += "<Day>18</Day>" & vbCrLf
            If Day19.Checked Then temp += "<Day>19</Day>" & vbCrLf
            If Day20.Checked Then temp += "<Day>20</Day>" & vbCrLf
            If Day21.Checked Then temp += "<Day>21</Day>" & vbCrLf
            If Day22.Checked Then temp += "<Day>22</Day>" & vbCrLf
            If Day23.Checked Then temp += "<Day>23</Day>" & vbCrLf
            If Day24.Checked Then temp += "<Day>24</Day>" & vbCrLf
            If Day25.Checked Then temp += "<Day>25</Day>" & vbCrLf
            If Day26.Checked Then temp += "<Day>26</Day>" & vbCrLf
            If Day27.Checked Then temp += "<Day>27</Day>" & vbCrLf
            If Day28.Checked Then temp += "<Day>28</Day>" & vbCrLf
            If Day29.Checked Then temp += "<Day>29</Day>" & vbCrLf
            If Day30.Checked Then temp += "<Day>30</Day>" & vbCrLf
            If Day31.Checked Then temp += "<Day>31</Day>" & vbCrLf

            Get_Monthly_Day_Values = temp


        Catch ex As Exception

        End Try
        Return Get_Monthly_Day_Values
    End Function
#End Region

#Region "Modify Scheduler - Monthly Task - Days Selected Values Collection  "
    ''' <summary>
    ''' Produces a 31-entry positional 0/1 list, one entry per day box, using the same scheme as the
    ''' month flag list. For example, only day 31 ticked gives thirty "0" entries followed by "1".
    ''' Entry n always corresponds to Dayn, so a reader of the stored list can index it by day
    ''' number minus one.
    ''' </summary>
    Private Function Get_Monthly_Day_Selected_List() As String
        Get_Monthly_Day_Selected_List = Nothing
        Try
            Dim temp As String = Nothing

            ' As with the month list, the first day assigns rather than appends, so temp is never
            ' Nothing by the time TrimEnd runs.
            If Day1.Checked = True Then temp = "1," Else temp = "0,"
            If Day2.Checked = True Then temp += "1," Else temp += "0,"
            If Day3.Checked = True Then temp += "1," Else temp += "0,"
            If Day4.Checked = True Then temp += "1," Else temp += "0,"
            If Day5.Checked = True Then temp += "1," Else temp += "0,"
            If Day6.Checked = True Then temp += "1," Else temp += "0,"
            If Day7.Checked = True Then temp += "1," Else temp += "0,"
            If Day8.Checked = True Then temp += "1," Else temp += "0,"
            If Day9.Checked = True Then temp += "1," Else temp += "0,"
            If Day10.Checked = True Then temp += "1," Else temp += "0,"
            If Day11.Checked = True Then temp += "1," Else temp += "0,"
            If Day12.Checked = True Then temp += "1," Else temp += "0,"
            If Day13.Checked = True Then temp += "1," Else temp += "0,"
            If Day14.Checked = True Then temp += "1," Else temp += "0,"
            If Day15.Checked = True Then temp += "1," Else temp += "0,"
            If Day16.Checked = True Then temp += "1," Else temp += "0,"
            If Day17.Checked = True Then temp += "1," Else temp += "0,"
            If Day18.Checked = True Then temp += "1," Else temp += "0,"
            If Day19.Checked = True Then temp += "1," Else temp += "0,"
            If Day20.Checked = True Then temp += "1," Else temp += "0,"
            If Day21.Checked = True Then temp += "1," Else temp += "0,"
            If Day22.Checked = True Then temp += "1," Else temp += "0,"
            If Day23.Checked = True Then temp += "1," Else temp += "0,"
            If Day24.Checked = True Then temp += "1," Else temp += "0,"
            If Day25.Checked = True Then temp += "1," Else temp += "0,"
            If Day26.Checked = True Then temp += "1," Else temp += "0,"
            If Day27.Checked = True Then temp += "1," Else temp += "0,"
            If Day28.Checked = True Then temp += "1," Else temp += "0,"
            If Day29.Checked = True Then temp += "1," Else temp += "0,"
            If Day30.Checked = True Then temp += "1," Else temp += "0,"
            If Day31.Checked = True Then temp += "1," Else temp += "0,"


            Try
                temp = temp.TrimEnd(",")
            Catch ex As Exception

            End Try
            Get_Monthly_Day_Selected_List = temp

        Catch ex As Exception

        End Try
        Return Get_Monthly_Day_Selected_List
    End Function
#End Region


#Region "Cancel"
    ''' <summary>
    ''' Closes the form without calling Save_Task_Details_To_DB, so pending edits on the form are
    ''' not written to the database.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
#End Region

End Class
