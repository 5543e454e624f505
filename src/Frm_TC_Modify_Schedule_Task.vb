<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_TC_Modify_Schedule_Task
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbo_Settings_Delete_task_not_Scheduled_value As ComboBox
    Friend WithEvents chk_Settings_Delete_task_not_Scheduled As CheckBox
    Friend WithEvents chk_Settings_force_it_to_stop As CheckBox
    Friend WithEvents cbo_Settings_Stop_the_task_if_it_runs_longerthan_value As ComboBox
    Friend WithEvents chk_Settings_Stop_the_task_if_it_runs_longerthan As CheckBox
    Friend WithEvents Label8 As Label
    ''' <summary>
    ''' Free text like the recurrence box, so a restart count read from it needs the same empty and
    ''' non-numeric handling.
    ''' </summary>
    Friend WithEvents txt_Conditions_restart_count_value As TextBox
    Friend WithEvents cbo_Settings_If_the_task_fails_restart_Time As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents chk_Settings_If_the_task_fails_restart As CheckBox
    Friend WithEvents Chk_Settings_Run_task_as_soon_as_possible As CheckBox
    Friend WithEvents chk_Settings_Allow_task_to_be_run_on_demand As CheckBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents Btn_Update As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label

    Private Action As String   '--> Local variable used to store the Program/Script value on the action of the task
    Private Program_script As String '--> Local variable used to store the Program/Script value
    Private Argument As String '--> Local Variable used to store the argument value of the action of the task
    ''' <summary>
    ''' Until assigned this holds DateTime.MinValue rather than a real creation date, so check for
    ''' that before showing or comparing it.
    ''' </summary>
    Private CreatedDate As DateTime '--> Local variable used to store the creat date of the task
    ''' <summary>
    ''' Like the other String fields here, this starts as Nothing, not an empty string, until the
    ''' task is loaded.
    ''' </summary>
    Private tskName As String  '-->  Local variable used to store the task name
    Private tskDesc As String  '-->  Local variable used to store the task desc
    ''' <summary>
    ''' Holds the scheduler helper object; it is Nothing until assigned, so any member call before
    ''' then throws a NullReferenceException.
    ''' </summary>
    Private TaskScheduler As GlobalVariable1.Task_Scheduler

End Class
