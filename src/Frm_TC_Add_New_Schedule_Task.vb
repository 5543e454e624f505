' Declares the controls and private fields of a partial Windows form for setting up a new
' scheduled task. Its check boxes set task options, and some are paired with a combo box or text
' box that holds the option's value. It also holds buttons, labels and fields for a task name, a
' description and a scheduler object.
Imports System.ComponentModel
Imports T_CAAT.ModuleClass
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.VisualBasic.FileIO
Imports Task = Microsoft.Win32.TaskScheduler.Task
Imports System.Security.Principal

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_TC_Add_New_Schedule_Task
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Holds the value for the delete-when-not-scheduled option that the check box on the next line
    ''' switches on.
    ''' </summary>
    Friend WithEvents cbo_Settings_Delete_task_not_Scheduled_value As ComboBox
    Friend WithEvents chk_Settings_Delete_task_not_Scheduled As CheckBox
    Friend WithEvents chk_Settings_force_it_to_stop As CheckBox
    ''' <summary>
    ''' Holds the time limit for the stop-if-it-runs-longer option that the next check box controls.
    ''' </summary>
    Friend WithEvents cbo_Settings_Stop_the_task_if_it_runs_longerthan_value As ComboBox
    Friend WithEvents chk_Settings_Stop_the_task_if_it_runs_longerthan As CheckBox
    Friend WithEvents Label8 As Label
    ''' <summary>
    ''' The restart count here and the restart time in the next combo box are the values for the
    ''' restart-on-failure check box.
    ''' </summary>
    Friend WithEvents txt_Conditions_restart_count_value As TextBox
    Friend WithEvents cbo_Settings_If_the_task_fails_restart_Time As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents chk_Settings_If_the_task_fails_restart As CheckBox
    Friend WithEvents Chk_Settings_Run_task_as_soon_as_possible As CheckBox
    Friend WithEvents chk_Settings_Allow_task_to_be_run_on_demand As CheckBox
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents Button1 As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label

    ''' <summary>
    ''' Task name and description are kept as plain strings beside the scheduler object below.
    ''' </summary>
    Private tskName As String
    Private tskDesc As String
    Private TaskScheduler As GlobalVariable1.Task_Scheduler

End Class
