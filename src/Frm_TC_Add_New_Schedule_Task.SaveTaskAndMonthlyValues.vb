' Saves a new scheduled-task record to a local Access database and turns the form's month,
' weekday, week-of-month and day-of-month checkboxes into text. Save_Task_Details_To_DB reads
' almost every column from the form-level TaskScheduler object, so that object has to be fully
' populated before the insert runs. Validation_For_Task_Name looks in the same table for a name
' built the same prefixed way. The Get_Monthly_* functions give two shapes: newline-separated
' XML-style elements for checked boxes only, and fixed-length comma lists of 1/0 flags with one
' slot per box. Two small handlers close the form and tie the system-mode combo to the wake
' option.
Imports System.Data.OleDb
Partial Public Class Frm_TC_Add_New_Schedule_Task
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Inserts one row into [Task_Schedular]. The SQL lists 47 columns but has only 46
    ''' placeholders, because the last column, SchedulerType, is the literal '2'. OleDb binds "?"
    ''' placeholders by position, not by name, so the AddWithValue calls below must stay in exactly
    ''' the column order of the INSERT. Adding, removing or reordering a column means changing both
    ''' the column list and the parameter list at the same place.
    ''' </summary>
    Private Sub Save_Task_Details_To_DB()
        Try

            ' Database folder under the shared pfFolderPath; Validation_For_Task_Name builds the
            ' same path, so a change here must be made there too.
            Dim PfPath As String = GlobalVariable1.pfFolderPath & "\PRISAREX\eCAAT"

            Dim ConString, sqlstring As String
            ' ACE OLEDB provider pointed at the .mdb file in that folder, with the password
            ' appended from the string that follows.
            ConString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & PfPath & "\Prisarex.mdb;Jet OLEDB:Database Password=" & ";"

            sqlstring = Nothing

            ' Placeholder count: four rows of ten plus six gives 46, matching the 46 parameters
            ' added below; SchedulerType is fixed to '2' in the SQL text, so callers cannot set
            ' it.
            sqlstring = "Insert into [Task_Schedular] ([TaskName],[Author],[Description],[TaskType],[TriggerType],[StartBoundary],[Recur_value],[SCH_WeekDay_Names],[SCH_Month_Names],[SCH_Days], " & _
                        "[Random_Delay],[Random_Delay_Value],[Task_Repeat],[Task_Repeat_Value],[Task_Repeat_Duration],[After_Task_Repeat_Duration],[Trigger_Execution_TimeLimit_Status],[Trigger_Execution_TimeLimit_Value], [EndBoundary_Status],[EndBoundary_Value],[Trigger_Enabled],[Actions],[Program_or_Script],[Arguments],[Idle_Status],[Computer_Idle_Value],[Computer_Wait_Idle_Value],[Ceases_To_be_Idle], " & _
                        "[Restart_idle_resumes],[Computer_is_on_AC_Power],[Computer_is_on_Battery_Power],[Wake_the_Computer],[Allow_Demand],[Missed_Task_Run_As_Possible],[Task_Fails_Restart_every_Status], " & _
                        "[Task_Fails_Restart_every_Time],[Task_Fails_Restart_every_Attempt],[Settings_Execution_Time_Limit_Status],[Settings_Execution_Time_Limit],[Allow_Hard_Terminate],[Delete_task_After_Status],[Delete_task_After_Value],  " & _
                        "[Multiple_Instance_Option],[Created_Date],[Status],[Wakeup_Mode],[SchedulerType]) " & _
                        "values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " & _
                        "?, ?, ?, ?, ?, ?, '2')"

            ' Both the connection and the command are wrapped in Using, so they are disposed even
            ' when Open or ExecuteNonQuery throws and the exception leaves the method.
            Using con As New OleDbConnection(ConString)
                con.Open()
                Using cmd As New OleDbCommand()
                    cmd.CommandText = sqlstring
                    cmd.Connection = con
                    ' Reference-type members are wrapped in If(x, "") so a value left as Nothing
                    ' is written as empty text; members passed without the wrapper are bound as
                    ' they are.
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Name, ""))
                    ' The Author column takes the text of lblDomain on this form, not a
                    ' TaskScheduler member.
                    cmd.Parameters.AddWithValue("?", If(lblDomain.Text, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Description, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.TaskType, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.TriggerType, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.StartBoundary, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Recur_value, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.SCH_WeekDay_Names, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.SCH_Month_Names, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.SCH_Days, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Random_Delay)
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Random_Delay_Value, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Task_Repeat)
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Task_Repeat_Value, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Task_Repeat_Duration, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.After_Task_Repeat_Duration)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Trigger_Execution_TimeLimit_Status)
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Trigger_Execution_TimeLimit_Value, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.EndBoundary_Status)
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.EndBoundary_Value, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Trigger_Enabled)
                    ' The Actions column is filled from the member named Action (singular).
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Action, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Program_or_Script, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Arguments, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Idle_Status)
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Computer_Idle_Value, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Computer_Wait_Idle_Value, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Ceases_To_be_Idle)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Restart_idle_resumes)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Computer_is_on_AC_Power)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Computer_is_on_Battery_Power)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Wake_the_Computer)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Allow_Demand)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Missed_Task_Run_As_Possible)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Task_Fails_Restart_every_Status)
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Task_Fails_Restart_every_Time, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Task_Fails_Restart_every_Attempt, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Settings_Execution_Time_Limit_Status)
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Settings_Execution_Time_Limit, ""))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Allow_Hard_Terminate)
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Delete_task_After_Status)
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Delete_task_After_Value, ""))
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Multiple_Instance_Option, ""))
                    ' CStr turns Created_Date into a string before it is bound, so the column
                    ' receives text rather than a typed date parameter.
                    cmd.Parameters.AddWithValue("?", CStr(TaskScheduler.Created_Date))
                    cmd.Parameters.AddWithValue("?", TaskScheduler.Status)
                    ' Last bound value is parameter 46 (Wakeup_Mode); any parameter added after it
                    ' would have no placeholder left to fill.
                    cmd.Parameters.AddWithValue("?", If(TaskScheduler.Wakeup_Mode, ""))
                    ' Runs the INSERT; no duplicate-name check happens here, so a caller that
                    ' wants unique names has to call Validation_For_Task_Name first.
                    cmd.ExecuteNonQuery()
                End Using
                ' Explicit close before the Using block disposes the connection anyway.
                con.Close()
            End Using

        Catch ex As Exception
            ' Rethrows with the original stack, so open or insert failures reach the caller
            ' unchanged.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Builds one "&lt;Day /&gt;" style element per checked weekday box, each ending in CRLF,
    ''' always in Sunday-to-Saturday order whatever order the boxes were ticked in. Example: Monday
    ''' and Friday checked gives "&lt;Monday /&gt;" CRLF "&lt;Friday /&gt;" CRLF. With no box
    ''' checked the result is Nothing, because nothing is ever appended.
    ''' </summary>
    Private Function Get_Monthly_WeekDays_Values() As String
        Get_Monthly_WeekDays_Values = Nothing
        Try
            ' Starts as Nothing; VB's & treats Nothing as an empty string, so the first append
            ' needs no special case.
            Dim MWeekDay_Names As String = Nothing
            If MSunday.Checked = True Then
                MWeekDay_Names = MWeekDay_Names & "<Sunday />" & vbCrLf
            End If
            If MMonday.Checked = True Then
                MWeekDay_Names = MWeekDay_Names & "<Monday />" & vbCrLf
            End If
            If MTuesday.Checked = True Then
                MWeekDay_Names = MWeekDay_Names & "<Tuesday />" & vbCrLf
            End If
            If MWednesday.Checked = True Then
                MWeekDay_Names = MWeekDay_Names & "<Wednesday />" & vbCrLf
            End If
            If MThursday.Checked = True Then
                MWeekDay_Names = MWeekDay_Names & "<Thursday />" & vbCrLf
            End If
            If MFriday.Checked = True Then
                MWeekDay_Names = MWeekDay_Names & "<Friday />" & vbCrLf
            End If
            If MSaturday.Checked = True Then
                MWeekDay_Names = MWeekDay_Names & "<Saturday />" & vbCrLf
            End If
            ' Returns from inside the Try; if anything above throws, the empty Catch drops it and
            ' the function falls through with its result still Nothing.
            Return MWeekDay_Names
        Catch ex As Exception

        End Try
        Get_Monthly_WeekDays_Values = Get_Monthly_WeekDays_Values
    End Function
    ''' <summary>
    ''' Week-of-month elements for the First to Fourth checkboxes, emitted as
    ''' "&lt;Week&gt;1&lt;/Week&gt;" through "&lt;Week&gt;4&lt;/Week&gt;" in ascending order, each
    ''' followed by CRLF. Only weeks 1 to 4 exist here. Example: First and Third checked gives
    ''' "&lt;Week&gt;1&lt;/Week&gt;" CRLF "&lt;Week&gt;3&lt;/Week&gt;" CRLF; none checked gives
    ''' Nothing.
    ''' </summary>
    Private Function Get_Monthly_Week_Values() As String
        Get_Monthly_Week_Values = Nothing
        Try
            Dim MWeek As String = Nothing
            If First.Checked = True Then
                MWeek = MWeek & "<Week>1</Week>" & vbCrLf
            End If
            If Second.Checked = True Then
                MWeek = MWeek & "<Week>2</Week>" & vbCrLf
            End If
            If Third.Checked = True Then
                MWeek = MWeek & "<Week>3</Week>" & vbCrLf
            End If
            If Fourth.Checked = True Then
                MWeek = MWeek & "<Week>4</Week>" & vbCrLf
            End If
            ' Result is Nothing when no week box is checked, so consumers must handle a missing
            ' value as well as an empty list.
            Return MWeek
        Catch ex As Exception

        End Try
        Get_Monthly_Week_Values = Get_Monthly_Week_Values
    End Function

    ''' <summary>
    ''' Month elements "&lt;January /&gt;" through "&lt;December /&gt;" for checked boxes only, in
    ''' calendar order, each followed by CRLF. Uses the same twelve checkboxes as
    ''' Get_Monthly_MonthNames_Selected, so the two outputs always describe the same selection in
    ''' different shapes.
    ''' </summary>
    Private Function Get_Monthly_Month_Values() As String
        Get_Monthly_Month_Values = Nothing
        Try
            Dim Monthly_Month As String = Nothing
            ' Example: January and March checked gives "<January />" CRLF "<March />" CRLF; with
            ' no month checked the function returns Nothing.
            If CheckBoxJan.Checked = True Then
                Monthly_Month = Monthly_Month & "<January />" & vbCrLf
            End If
            If CheckBoxFeb.Checked = True Then
                Monthly_Month = Monthly_Month & "<February />" & vbCrLf
            End If
            If CheckBoxMarch.Checked = True Then
                Monthly_Month = Monthly_Month & "<March />" & vbCrLf
            End If
            If CheckBoxApril.Checked = True Then
                Monthly_Month = Monthly_Month & "<April />" & vbCrLf
            End If
            If CheckBoxMay.Checked = True Then
                Monthly_Month = Monthly_Month & "<May />" & vbCrLf
            End If
            If CheckBoxJune.Checked = True Then
                Monthly_Month = Monthly_Month & "<June />" & vbCrLf
            End If
            If CheckBoxJuly.Checked = True Then
                Monthly_Month = Monthly_Month & "<July />" & vbCrLf
            End If
            If CheckBoxAugust.Checked = True Then
                Monthly_Month = Monthly_Month & "<August />" & vbCrLf
            End If
            If CheckBoxSeptember.Checked = True Then
                Monthly_Month = Monthly_Month & "<September />" & vbCrLf
            End If
            If CheckBoxOctober.Checked = True Then
                Monthly_Month = Monthly_Month & "<October />" & vbCrLf
            End If
            If CheckBoxNovember.Checked = True Then
                Monthly_Month = Monthly_Month & "<November />" & vbCrLf
            End If
            If CheckBoxDecember.Checked = True Then
                Monthly_Month = Monthly_Month & "<December />" & vbCrLf
            End If
            ' If the Try block throws, the empty Catch swallows it and the function returns
            ' Nothing.
            Return Monthly_Month
        Catch ex As Exception

        End Try
        Get_Monthly_Month_Values = Get_Monthly_Month_Values
    End Function
    ''' <summary>
    ''' Gives a fixed-length list of twelve flags, one per month from January to December, with "1"
    ''' for checked and "0" for unchecked, separated by commas. Example: January and March checked
    ''' gives "1,0,1,0,0,0,0,0,0,0,0,0". A flag's position, not its value, identifies the month, so
    ''' anything parsing this list depends on the January-first order.
    ''' </summary>
    Private Function Get_Monthly_MonthNames_Selected() As String
        Get_Monthly_MonthNames_Selected = Nothing
        Try
            ' Unlike the element builders, this string is never Nothing once the first check runs,
            ' because every month appends either "1," or "0,".
            Dim Monthly_Month_Values As String = Nothing

            ' January assigns rather than appends, which starts the list from scratch.
            If CheckBoxJan.Checked = True Then
                Monthly_Month_Values = "1,"
            Else
                Monthly_Month_Values = "0,"
            End If
            If CheckBoxFeb.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxMarch.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxApril.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxMay.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxJune.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxJuly.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxAugust.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxSeptember.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxOctober.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxNovember.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            If CheckBoxDecember.Checked = True Then
                Monthly_Month_Values = Monthly_Month_Values & "1,"
            Else
                Monthly_Month_Values = Monthly_Month_Values & "0,"
            End If
            ' Each entry ends in exactly one comma, so trimming trailing commas removes only the
            ' final separator, leaving 12 flags and 11 commas.
            Try
                ' The "," string is converted to the single comma character TrimEnd expects.
                Monthly_Month_Values = Monthly_Month_Values.TrimEnd(",")
            Catch ex As Exception

            End Try

            ' Returns the trimmed list; the outer Catch only matters if something above throws, in
            ' which case the result stays Nothing.
            Return Monthly_Month_Values
        Catch ex As Exception

        End Try
        Get_Monthly_MonthNames_Selected = Get_Monthly_MonthNames_Selected
    End Function
    ''' <summary>
    ''' Day-of-month elements "&lt;Day&gt;1&lt;/Day&gt;" through "&lt;Day&gt;31&lt;/Day&gt;" for the
    ''' Day1 to Day31 checkboxes, in ascending order, each ending in CRLF. Example: Day1 and Day15
    ''' checked gives "&lt;Day&gt;1&lt;/Day&gt;" CRLF "&lt;Day&gt;15&lt;/Day&gt;" CRLF. With no day
    ''' checked the result is Nothing.
    ''' </summary>
    Private Function Get_Monthly_Day_Values() As String
        Get_Monthly_Day_Values = Nothing
        Try
            Dim Monthly_Day_count As String = Nothing
            ' The variable name says count, but it holds the accumulated element text, not a
            ' number.
            If Day1.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>1</Day>" & vbCrLf
            End If
            If Day2.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>2</Day>" & vbCrLf
            End If
            If Day3.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>3</Day>" & vbCrLf
            End If
            If Day4.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>4</Day>" & vbCrLf
            End If
            If Day5.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>5</Day>" & vbCrLf
            End If
            If Day6.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>6</Day>" & vbCrLf
            End If
            If Day7.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>7</Day>" & vbCrLf
            End If
            If Day8.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>8</Day>" & vbCrLf
            End If
            If Day9.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>9</Day>" & vbCrLf
            End If
            If Day10.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>10</Day>" & vbCrLf
            End If
            If Day11.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>11</Day>" & vbCrLf
            End If
            If Day12.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>12</Day>" & vbCrLf
            End If
            If Day13.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>13</Day>" & vbCrLf
            End If
            If Day14.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>14</Day>" & vbCrLf
            End If
            If Day15.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>15</Day>" & vbCrLf
            End If
            If Day16.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>16</Day>" & vbCrLf
            End If
            If Day17.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>17</Day>" & vbCrLf
            End If
            If Day18.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>18</Day>" & vbCrLf
            End If
            If Day19.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>19</Day>" & vbCrLf
            End If
            If Day20.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>20</Day>" & vbCrLf
            End If
            If Day21.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>21</Day>" & vbCrLf
            End If
            If Day22.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>22</Day>" & vbCrLf
            End If
            If Day23.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>23</Day>" & vbCrLf
            End If
            If Day24.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>24</Day>" & vbCrLf
            End If
            If Day25.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>25</Day>" & vbCrLf
            End If
            If Day26.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>26</Day>" & vbCrLf
            End If
            If Day27.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>27</Day>" & vbCrLf
            End If
            If Day28.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>28</Day>" & vbCrLf
            End If
            If Day29.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>29</Day>" & vbCrLf
            End If
            If Day30.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>30</Day>" & vbCrLf
            End If
            If Day31.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "<Day>31</Day>" & vbCrLf
            End If
            ' Returns the joined elements; the Catch below leaves the result as Nothing if the Try
            ' throws.
            Return Monthly_Day_count
        Catch ex As Exception

        End Try
        Get_Monthly_Day_Values = Get_Monthly_Day_Values
    End Function
    ''' <summary>
    ''' Fixed-length list of 31 comma-separated flags, slot n being "1" when DayN is checked and "0"
    ''' otherwise. Example: only Day2 and Day31 checked gives "0,1," followed by twenty-eight "0,"
    ''' entries and a final "1". The length is always 31 entries whatever the selection, so a parser
    ''' can index a day directly by position.
    ''' </summary>
    Private Function Get_Monthly_Day_Selected_List() As String
        Get_Monthly_Day_Selected_List = Nothing
        Try
            Dim Monthly_Day_count As String = Nothing

            ' Day1 assigns instead of appending, which resets any earlier content.
            If Day1.Checked = True Then
                Monthly_Day_count = "1,"
            Else
                Monthly_Day_count = "0,"
            End If
            If Day2.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day3.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day4.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day5.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day6.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day7.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day8.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day9.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day10.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day11.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day12.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day13.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day14.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day15.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day16.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day17.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day18.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day19.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day20.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day21.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day22.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day23.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day24.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day25.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day26.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day27.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day28.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day29.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day30.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If
            If Day31.Checked = True Then
                Monthly_Day_count = Monthly_Day_count & "1,"
            Else
                Monthly_Day_count = Monthly_Day_count & "0,"
            End If


            ' Removes only the last comma, because every one of the 31 entries ends in a single
            ' comma and flags are never empty.
            Try
                Monthly_Day_count = Monthly_Day_count.TrimEnd(",")
            Catch ex As Exception

            End Try
            ' Returned list has 31 flags and 30 commas; Nothing is possible only if the outer Try
            ' throws.
            Return Monthly_Day_count
        Catch ex As Exception

        End Try
        Get_Monthly_Day_Selected_List = Get_Monthly_Day_Selected_List
    End Function
    ''' <summary>
    ''' Returns True when [Task_Schedular] already holds a row whose TaskName equals "TCAAT - "
    ''' followed by the text box contents, and False otherwise. Example: txtTaskName "Backup" looks
    ''' up "TCAAT - Backup". Database errors are rethrown rather than reported as False.
    ''' </summary>
    Private Function Validation_For_Task_Name() As Boolean
        ' Nothing for a Boolean is False; the next line sets False explicitly anyway before the
        ' query runs.
        Validation_For_Task_Name = Nothing
        Try
            Validation_For_Task_Name = False
            ' Same folder and connection string as Save_Task_Details_To_DB; both must point at the
            ' same database for the name check to mean anything.
            Dim PfPath As String = GlobalVariable1.pfFolderPath & "\PRISAREX\eCAAT"
            Dim ConString, sqlstring As String
            ConString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & PfPath & "\Prisarex.mdb;Jet OLEDB:Database Password=" & ";"
            sqlstring = Nothing
            ' Only SL_NO is selected because the check needs just the existence of a matching row,
            ' not its data.
            sqlstring = "Select SL_NO from [Task_Schedular] where [TaskName] = ? "
            Using con As New OleDbConnection(ConString)
                con.Open()
                Using cmd As New OleDbCommand()
                    cmd.CommandText = sqlstring
                    cmd.Connection = con
                    ' The prefix is added here, so the text box holds the bare name while the
                    ' table stores the prefixed form; the comparison uses the prefixed value.
                    cmd.Parameters.AddWithValue("?", "TCAAT - " & txtTaskName.Text)
                    Dim reader As OleDbDataReader = cmd.ExecuteReader()
                    ' Every row read sets the flag to True, so one match is enough and duplicates
                    ' change nothing.
                    Do While reader.Read()
                        Validation_For_Task_Name = True
                    Loop
                    ' The reader is closed explicitly because it is not in its own Using block; if
                    ' ExecuteReader or Read throws, it skips this line and the exception goes to
                    ' the Catch.
                    reader.Close()
                End Using
                con.Close()
            End Using
            ' Returns from inside the Try, so a result is only given after the query has run
            ' without error.
            Return Validation_For_Task_Name
        Catch ex As Exception
            ' Rethrows so a failed lookup surfaces as an error instead of looking like a free task
            ' name.
            Throw
        End Try
        Validation_For_Task_Name = Validation_For_Task_Name
    End Function

    ''' <summary>
    ''' Closes the form without saving; nothing is written unless Save_Task_Details_To_DB has
    ''' already run.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Keeps the system-mode combo usable only while the wake option is checked, so a mode can be
    ''' chosen only when waking is requested.
    ''' </summary>
    Private Sub Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.CheckedChanged
        Try
            ' Enabled simply follows the checkbox state; the combo's selected value is kept when
            ' it is disabled, so code reading it later still sees the last choice.
            If Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Checked = True Then
                Cbo_Conditions_System_Mode.Enabled = True
            Else
                Cbo_Conditions_System_Mode.Enabled = False
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
