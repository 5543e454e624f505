' Shows the scheduled tasks of scheduler type '2' from the Task_Schedular table of an Access
' database in a grid, and lets the user create, modify, delete, run and enable or disable them. It
' keeps that table and Windows Task Scheduler in step by running schtasks commands. Every handler
' that changes tasks ends by calling Load_Schedule_Details to rebuild the grid. The row handlers
' depend on the grid layout that method produces: hidden SL_NO in column 0, TaskName in column 1,
' and the computed Task Status in the last column. GlobalVariable1.pfFolderPath is the root for
' both the database and the theme files, and a set of ribbon buttons reload colour themes from it.
Imports System.IO
Public Class Frm_TC_ViewSchedules
    Private Sub Frm_TC_ViewSchedules_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call Load_Theme_Ini()
        Catch ex As Exception

        End Try
        ' This sits outside the Try, so the grid is filled even when theme loading fails.
        Call Load_Schedule_Details()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the database on every call by binding a fresh DataTable as the
    ''' DataSource, which replaces the previous rows and columns. Any failure (missing file,
    ''' provider or table) is swallowed, and the grid keeps whatever it showed before.
    ''' </summary>
    Private Sub Load_Schedule_Details()
        Try
            DGVTasks.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            DGVTasks.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            Dim i As Integer = 0
            DGVTasks.VirtualMode = False

            Dim db_name As String

            Dim folderPath As String = GlobalVariable1.pfFolderPath & "\WINCER\eCAAT"
            db_name = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & folderPath & "\Wincer.mdb;Jet OLEDB:Database Password=" & ";"

            Dim strSQL As String = Nothing

            ' The column order here sets Cells(0) = SL_NO, Cells(1) = TaskName and the last cell =
            ' Task Status, and the other handlers index by those positions. Status 0 becomes
            ' 'Disabled' and any other value becomes 'Enabled'.
            strSQL = "Select  [SL_NO],[TaskName],[Author],[Description],[Created_Date]," &
                    "iif([Status]=0,'Disabled','Enabled') as [Task Status] from  [Task_Schedular] where [SchedulerType] = '2' "

            Dim dt2 As New DataTable()
            Using conect As New OleDbConnection(db_name)
                conect.Open()
                Using da21 As New OleDbDataAdapter(strSQL, conect)
                    da21.Fill(dt2)
                End Using
                conect.Close()
            End Using
            DGVTasks.DataSource = dt2
            ' SL_NO is only hidden, not removed, so the modify, delete and toggle handlers can
            ' still read the row key from it.
            DGVTasks.Columns(0).Visible = False
            DGVTasks.AllowUserToAddRows = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Mnu_TC_Btn_Create_Scheduler_Click(sender As Object, e As EventArgs) Handles Mnu_TC_Btn_Create_Scheduler.Click
        Try
            ' TCTemp stays "Yes" only while the create dialog is open. The Finally block resets it
            ' to "No" even if the dialog throws.
            GlobalVariable1.TCTemp = "Yes"
            Using Sched As New Frm_TC_Add_New_Schedule_Task
                Sched.ShowDialog()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            GlobalVariable1.TCTemp = "No"
        End Try
        ' Runs after the Finally block whether the dialog succeeded or failed, so a newly saved
        ' task appears at once.
        Call Load_Schedule_Details()
    End Sub

    Private Sub Mnu_TC_Btn_Modify_Scheduler_Click(sender As Object, e As EventArgs) Handles Mnu_TC_Btn_Modify_Scheduler.Click
        Dim Sel_Rows As Integer
        ' SelectedRows.Count - 1 is -1 only when nothing is selected; the value is used for
        ' nothing else.
        Sel_Rows = DGVTasks.SelectedRows.Count - 1
        If Sel_Rows = -1 Then
            MessageBox.Show("No Task Selected to be Modified", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else

            Dim TaskName As String = Nothing
            Using Template_Form As New Frm_TC_Modify_Schedule_Task
                ' Each selected row overwrites Task_ID and TaskName. With several rows selected,
                ' only the last row enumerated is passed to the dialog and named in the prompt.
                For Each DR As DataGridViewRow In DGVTasks.SelectedRows
                    Template_Form.Task_ID = DR.Cells("SL_NO").Value.ToString()
                    TaskName = Convert.ToString(DR.Cells(1).Value)
                Next

                If MessageBox.Show("Are you Sure you want to Modify the Task " & TaskName & "?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Template_Form.ShowDialog()
                    ' The grid is reloaded only when the user confirmed and the dialog was shown.
                    Call Load_Schedule_Details()
                End If
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Asks for confirmation once per selected row. For each confirmed row it deletes the database
    ''' record by SL_NO and then deletes the Windows task of the same name. Declined rows are left
    ''' untouched in both places.
    ''' </summary>
    Private Sub Mnu_TC_Btn_Delete_Scheduler_Click(sender As Object, e As EventArgs) Handles Mnu_TC_Btn_Delete_Scheduler.Click
        Dim Sel_Rows As Integer
        Sel_Rows = DGVTasks.SelectedRows.Count - 1
        If Sel_Rows = -1 Then
            MessageBox.Show("No Task Selected to be Removed", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        For Each DR As DataGridViewRow In DGVTasks.SelectedRows

            Dim TaskName As String = DR.Cells(1).Value
            ' Double quotes are stripped so the name stays inside one quoted /tn argument. For
            ' example, a name of My "A" Task gives: schtasks /delete /tn "My A Task" /f, where /f
            ' suppresses the schtasks prompt.
            Dim command As String = "schtasks /delete /tn " & """" & Replace(TaskName, """", "") & """" & " /f"

            If MessageBox.Show("Are you Sure you want to Remove the Task " & TaskName & "?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Dim db_name As String

                Dim folderPath As String = GlobalVariable1.pfFolderPath & "\WINCER\eCAAT"
                db_name = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & folderPath & "\Wincer.mdb;Jet OLEDB:Database Password=" & ";"

                Dim strSQL As String = Nothing

                strSQL = "Delete  from  [Task_Schedular] where [SL_NO] = ? "

                Dim dt2 As New DataTable()
                Using conect As New OleDbConnection(db_name)
                    conect.Open()
                    Using cmd As New OleDbCommand(strSQL, conect)
                        ' OleDb binds parameters by position, so this value fills the single ?
                        ' placeholder whatever name is given.
                        cmd.Parameters.AddWithValue("@SL_NO", DR.Cells(0).Value)
                        cmd.ExecuteNonQuery()
                    End Using
                    conect.Close()
                End Using
                ' Shell starts schtasks hidden and returns without waiting, so the database row is
                ' already gone whether or not the scheduler deletion succeeds.
                Shell(command, AppWinStyle.Hide)
            End If
        Next

        Try
            ' Reloads once after all rows are handled, even if every prompt was declined.
            Call Load_Schedule_Details()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Starts each confirmed task immediately through schtasks /run. Nothing in the database
    ''' changes, so the grid is not reloaded.
    ''' </summary>
    Private Sub Btn_Run_Click(sender As Object, e As EventArgs) Handles Mnu_Btn_Run_Task.Click
        Dim Sel_Rows As Integer
        Sel_Rows = DGVTasks.SelectedRows.Count - 1
        If Sel_Rows = -1 Then
            MessageBox.Show("No Task Selected to Run", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        For Each DR As DataGridViewRow In DGVTasks.SelectedRows
            Dim TaskName As String = DR.Cells(1).Value
            ' Quotes are stripped from the name here for the same reason as in the delete handler.
            Dim command As String = "schtasks /run /tn " & """" & Replace(TaskName, """", "") & """" & " "

            If MessageBox.Show("Do you want to run the eCAAT Task " & TaskName & "?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Shell(command, AppWinStyle.Hide)
            End If
        Next
    End Sub

    Private Sub Mnu_TC_Btn_View_Schedules_Click(sender As Object, e As EventArgs) Handles Mnu_TC_Btn_View_Schedules.Click
        Try
            ' Refresh only; the swallowed error means a failed reload leaves the old rows on
            ' screen.
            Call Load_Schedule_Details()

        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Switches each selected task to the opposite state, based on the Task Status text computed by
    ''' the query. "Enabled" leads to disabling, and any other text leads to enabling. Each change
    ''' first runs schtasks /change and then records the new state through Update_Status.
    ''' </summary>
    Private Sub Mnu_TC_EnabledOrDisable_Click(sender As Object, e As EventArgs) Handles Mnu_TC_EnabledOrDisable.Click
        Try
            Dim Sel_Rows As Integer
            Sel_Rows = DGVTasks.SelectedRows.Count - 1
            If Sel_Rows = -1 Then
                MessageBox.Show("No Task Selected to Enable/Disable", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            For Each DR As DataGridViewRow In DGVTasks.SelectedRows
                Dim TaskName As String = DR.Cells(1).Value
                Dim command As String = Nothing
                ' Reads the last column, which the query always fills with 'Enabled' or
                ' 'Disabled'. Reordering the SELECT list would change what this reads.
                Dim ss As String = DR.Cells(DGVTasks.Columns.Count - 1).Value
                If ss = "Enabled" Then
                    command = "schtasks.exe /change /tn  " & """" & Replace(TaskName, """", "") & """" & "  /disable "
                    If MessageBox.Show("Do you want to Disable the eCAAT Task " & TaskName & "?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        Shell(command, AppWinStyle.Hide)
                        ' The 0 converts to False for the Boolean parameter, and the 1 below
                        ' converts to True.
                        Call Update_Status(0, DR.Cells(0).Value)


                    End If
                Else
                    command = "schtasks.exe /change /tn  " & """" & Replace(TaskName, """", "") & """" & "  /enable "
                    If MessageBox.Show("Do you want to Enable the eCAAT Task " & TaskName & "?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        Shell(command, AppWinStyle.Hide)
                        Call Update_Status(1, DR.Cells(0).Value)

                    End If

                End If
            Next

            Try
                ' Reloads so the Task Status column shows the values just written.
                Call Load_Schedule_Details()

            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes the Status column for one SL_NO. The Boolean is concatenated as the text True or
    ''' False, which Access SQL reads as -1 or 0, so the load query shows -1 as 'Enabled' and 0 as
    ''' 'Disabled'. Errors are reported in a message box rather than rethrown, so the toggle loop
    ''' carries on to the next row and the reload.
    ''' </summary>
    Private Sub Update_Status(EnableStatus As Boolean, Task_ID As Integer)
        Try


            Dim db_name As String

            Dim folderPath As String = GlobalVariable1.pfFolderPath & "\WINCER\eCAAT"
            db_name = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & folderPath & "\Wincer.mdb;Jet OLEDB:Database Password=" & ";"


            Dim strSQL As String = Nothing
            ' For example, EnableStatus False and Task_ID 7 produce: Update [Task_Schedular] set
            ' [Status]=False where [SL_NO]= 7.
            strSQL = "Update [Task_Schedular] set [Status]=" & EnableStatus & " where [SL_NO]= " & Task_ID & " "
            Using conect As New OleDbConnection(db_name)

                conect.Open()
                Using Cmd As New OleDbCommand()
                    Cmd.CommandText = strSQL
                    Cmd.Connection = conect
                    Cmd.ExecuteNonQuery()
                End Using
                conect.Close()
            End Using


        Catch ex As Exception
            MessageBox.Show("The status of the Task could not be saved: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Mnu_TC_Btn_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the startup theme. ReadThemeIniFile receives the full text of the ini file, not a
    ''' file name, and Ribbon1.Refresh repaints the ribbon with the new colour table. If the file is
    ''' missing, the exception is swallowed and the current colours stay.
    ''' </summary>
    Private Sub Load_Theme_Ini()
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\BluewithLightBgTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each Btn_Sty handler follows the same read, apply and refresh steps as Load_Theme_Ini,
    ''' differing only in which ini file is read; Btn_Sty3 reloads the startup theme file.
    ''' </summary>
    Private Sub Btn_Sty1_Click(sender As Object, e As EventArgs) Handles Btn_Sty1.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\BlackGrayTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty2_Click(sender As Object, e As EventArgs) Handles Btn_sty2.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\BlueTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty3_Click(sender As Object, e As EventArgs) Handles Btn_Sty3.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\BluewithLightBgTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty4_Click(sender As Object, e As EventArgs) Handles Btn_Sty4.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\GreenTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty5_Click(sender As Object, e As EventArgs) Handles Btn_Sty5.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\GreenwithLightBgTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty6_Click(sender As Object, e As EventArgs) Handles Btn_Sty6.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\lightOrangeTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty7_Click(sender As Object, e As EventArgs) Handles Btn_Sty7.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\lightOrangeTheme2.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty8_Click(sender As Object, e As EventArgs) Handles Btn_Sty8.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\OrangeTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty9_Click(sender As Object, e As EventArgs) Handles Btn_Sty9.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\OrangewithLightBgTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty10_Click(sender As Object, e As EventArgs) Handles Btn_Sty10.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\PurpleTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty11_Click(sender As Object, e As EventArgs) Handles Btn_Sty11.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\PurplewithLightBgTheme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty12_Click(sender As Object, e As EventArgs) Handles Btn_Sty12.Click
        Try
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Themes\BlackGrayThemes2.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Sty13_Click(sender As Object, e As EventArgs) Handles Btn_Sty13.Click
        Try
            ' Unlike the other style buttons, this one reads from the T_CAAT folder itself rather
            ' than its Themes subfolder.
            Dim themeName As String = File.ReadAllText(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\Black_theme.ini")
            Theme.ColorTable.ReadThemeIniFile(themeName)
            Ribbon1.Refresh()
        Catch ex As Exception

        End Try
    End Sub
End Class
