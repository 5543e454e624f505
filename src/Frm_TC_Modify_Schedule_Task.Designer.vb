Partial Class Frm_TC_Modify_Schedule_Task
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TC_Modify_Schedule_Task))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.General = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblDomain = New System.Windows.Forms.LinkLabel()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtTaskDesc = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Chk_General_Run_with_highest_privileges = New System.Windows.Forms.CheckBox()
        Me.Chk_Generak_Dont_Store_Password = New System.Windows.Forms.CheckBox()
        Me.rb_General_When_user_loggen_on_or_not = New System.Windows.Forms.RadioButton()
        Me.rb_General_When_user_logged_on = New System.Windows.Forms.RadioButton()
        Me.txtTaskName = New System.Windows.Forms.TextBox()
        Me.Triggers = New System.Windows.Forms.TabPage()
        Me.GrpBoxGroupOn = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.rb_Triggers_One_Time = New System.Windows.Forms.RadioButton()
        Me.rb_Triggers_Daily = New System.Windows.Forms.RadioButton()
        Me.rb_Triggers_Weekly = New System.Windows.Forms.RadioButton()
        Me.rb_Triggers_Monthly = New System.Windows.Forms.RadioButton()
        Me.Grp_Triggers_Advance_Settings = New System.Windows.Forms.GroupBox()
        Me.chk_Triggers_Advanced_Settings_Enabled = New System.Windows.Forms.CheckBox()
        Me.DT_Triggers_Advanced_Settings_Expire_Time = New System.Windows.Forms.DateTimePicker()
        Me.DT_Triggers_Advanced_Settings_Expire_Date = New System.Windows.Forms.DateTimePicker()
        Me.chk_Triggers_advanced_settings_expire = New System.Windows.Forms.CheckBox()
        Me.cbo_triggers_advanced_stop_task_time = New System.Windows.Forms.ComboBox()
        Me.chk_triggers_advanced_settings_stop_task = New System.Windows.Forms.CheckBox()
        Me.chk_triggers_advanced_settings_stop_repeat_task = New System.Windows.Forms.CheckBox()
        Me.cbo_Triggers_advance_settings_repeat_duration = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cbo_Triggers_advanced_settings_repeat_time = New System.Windows.Forms.ComboBox()
        Me.Chk_Triggers_Advanced_Settings_Repeat_task = New System.Windows.Forms.CheckBox()
        Me.Cbo_Triggers_Advance_settings_Delay_Time = New System.Windows.Forms.ComboBox()
        Me.chk_Triggers_advanced_settings_Delay_task = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.DT_Triggers_StartTime = New System.Windows.Forms.DateTimePicker()
        Me.DT_Triggers_StartDate = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Grp_Triggers_Weekly = New System.Windows.Forms.GroupBox()
        Me.Grp_Triggers_Monthly = New System.Windows.Forms.GroupBox()
        Me.MSaturday = New System.Windows.Forms.CheckBox()
        Me.MFriday = New System.Windows.Forms.CheckBox()
        Me.MWednesday = New System.Windows.Forms.CheckBox()
        Me.MSunday = New System.Windows.Forms.CheckBox()
        Me.MTuesday = New System.Windows.Forms.CheckBox()
        Me.Last = New System.Windows.Forms.CheckBox()
        Me.MThursday = New System.Windows.Forms.CheckBox()
        Me.Day27 = New System.Windows.Forms.CheckBox()
        Me.Fourth = New System.Windows.Forms.CheckBox()
        Me.MMonday = New System.Windows.Forms.CheckBox()
        Me.Third = New System.Windows.Forms.CheckBox()
        Me.rb_Triggers_Monthly_on = New System.Windows.Forms.RadioButton()
        Me.Day23 = New System.Windows.Forms.CheckBox()
        Me.Second = New System.Windows.Forms.CheckBox()
        Me.rb_Triggers_Monthly_Day = New System.Windows.Forms.RadioButton()
        Me.First = New System.Windows.Forms.CheckBox()
        Me.Day26 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxJuly = New System.Windows.Forms.CheckBox()
        Me.Day25 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMay = New System.Windows.Forms.CheckBox()
        Me.Day30 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxMarch = New System.Windows.Forms.CheckBox()
        Me.Day28 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDecember = New System.Windows.Forms.CheckBox()
        Me.Day31 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxNovember = New System.Windows.Forms.CheckBox()
        Me.Day29 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxOctober = New System.Windows.Forms.CheckBox()
        Me.Day24 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSeptember = New System.Windows.Forms.CheckBox()
        Me.Day16 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAugust = New System.Windows.Forms.CheckBox()
        Me.Day12 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxJune = New System.Windows.Forms.CheckBox()
        Me.Day15 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxApril = New System.Windows.Forms.CheckBox()
        Me.Day14 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFeb = New System.Windows.Forms.CheckBox()
        Me.Day21 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxJan = New System.Windows.Forms.CheckBox()
        Me.Day19 = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Day17 = New System.Windows.Forms.CheckBox()
        Me.Day22 = New System.Windows.Forms.CheckBox()
        Me.Day1 = New System.Windows.Forms.CheckBox()
        Me.Day20 = New System.Windows.Forms.CheckBox()
        Me.Day2 = New System.Windows.Forms.CheckBox()
        Me.Day18 = New System.Windows.Forms.CheckBox()
        Me.Day7 = New System.Windows.Forms.CheckBox()
        Me.Day13 = New System.Windows.Forms.CheckBox()
        Me.Day9 = New System.Windows.Forms.CheckBox()
        Me.Day5 = New System.Windows.Forms.CheckBox()
        Me.Day11 = New System.Windows.Forms.CheckBox()
        Me.Day6 = New System.Windows.Forms.CheckBox()
        Me.Day4 = New System.Windows.Forms.CheckBox()
        Me.Day8 = New System.Windows.Forms.CheckBox()
        Me.Day3 = New System.Windows.Forms.CheckBox()
        Me.Day10 = New System.Windows.Forms.CheckBox()
        Me.txt_Triggers_OneTime_Recur_Days_Value = New System.Windows.Forms.TextBox()
        Me.lbl_Triggers_OneTime_Recur_2 = New System.Windows.Forms.Label()
        Me.lbl_Triggers_OneTime_Recur_1 = New System.Windows.Forms.Label()
        Me.Grp_Triggers_WeekDays = New System.Windows.Forms.GroupBox()
        Me.RdoWeeklyEverySaturday = New System.Windows.Forms.CheckBox()
        Me.RdoWeeklyEveryFriday = New System.Windows.Forms.CheckBox()
        Me.RdoWeeklyEverySunday = New System.Windows.Forms.CheckBox()
        Me.RdoWeeklyEveryThursday = New System.Windows.Forms.CheckBox()
        Me.RdoWeeklyEveryMonday = New System.Windows.Forms.CheckBox()
        Me.RdoWeeklyEveryWednesday = New System.Windows.Forms.CheckBox()
        Me.RdoWeeklyEveryTuesday = New System.Windows.Forms.CheckBox()
        Me.cbo_Triggers_Task_Type = New System.Windows.Forms.ComboBox()
        Me.Lbl_Triggers_Task_type = New System.Windows.Forms.Label()
        Me.Conditions = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
        Me.Grp_Conditions_Idle_Settings = New System.Windows.Forms.GroupBox()
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state = New System.Windows.Forms.CheckBox()
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer = New System.Windows.Forms.CheckBox()
        Me.Cbo_Conditions_Idle_Settings_wait_idle_time = New System.Windows.Forms.ComboBox()
        Me.Cbo_Conditions_Idle_Settings_Start_the_task_Time = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Chk_Conditions_Idle_Settings_Start_the_task = New System.Windows.Forms.CheckBox()
        Me.Grp_Conditions_Power_Settings = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Cbo_Conditions_System_Mode = New System.Windows.Forms.ComboBox()
        Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task = New System.Windows.Forms.CheckBox()
        Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power = New System.Windows.Forms.CheckBox()
        Me.Chk_Conditions_Power_Settings_start_the_task = New System.Windows.Forms.CheckBox()
        Me.Settings = New System.Windows.Forms.TabPage()
        Me.GrpBoxAnalysisClassifyConditionRngedummy = New System.Windows.Forms.GroupBox()
        Me.cbo_Settings_running_instance_type = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cbo_Settings_Delete_task_not_Scheduled_value = New System.Windows.Forms.ComboBox()
        Me.chk_Settings_Delete_task_not_Scheduled = New System.Windows.Forms.CheckBox()
        Me.chk_Settings_force_it_to_stop = New System.Windows.Forms.CheckBox()
        Me.cbo_Settings_Stop_the_task_if_it_runs_longerthan_value = New System.Windows.Forms.ComboBox()
        Me.chk_Settings_Stop_the_task_if_it_runs_longerthan = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txt_Conditions_restart_count_value = New System.Windows.Forms.TextBox()
        Me.cbo_Settings_If_the_task_fails_restart_Time = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chk_Settings_If_the_task_fails_restart = New System.Windows.Forms.CheckBox()
        Me.Chk_Settings_Run_task_as_soon_as_possible = New System.Windows.Forms.CheckBox()
        Me.chk_Settings_Allow_task_to_be_run_on_demand = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_Update = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.General.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Triggers.SuspendLayout()
        Me.GrpBoxGroupOn.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Grp_Triggers_Advance_Settings.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Grp_Triggers_Weekly.SuspendLayout()
        Me.Grp_Triggers_Monthly.SuspendLayout()
        Me.Grp_Triggers_WeekDays.SuspendLayout()
        Me.Conditions.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel6.SuspendLayout()
        Me.Grp_Conditions_Idle_Settings.SuspendLayout()
        Me.Grp_Conditions_Power_Settings.SuspendLayout()
        Me.Settings.SuspendLayout()
        Me.GrpBoxAnalysisClassifyConditionRngedummy.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(698, 504)
        Me.TableLayoutPanel1.TabIndex = 8
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.General)
        Me.TabControl1.Controls.Add(Me.Triggers)
        Me.TabControl1.Controls.Add(Me.Conditions)
        Me.TabControl1.Controls.Add(Me.Settings)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.TabControl1.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.TabControl1.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabControl1.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabControl1.DisplayStyleProvider.FocusTrack = False
        Me.TabControl1.DisplayStyleProvider.HotTrack = True
        Me.TabControl1.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabControl1.DisplayStyleProvider.Opacity = 1!
        Me.TabControl1.DisplayStyleProvider.Overlap = 16
        Me.TabControl1.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabControl1.DisplayStyleProvider.Radius = 16
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(692, 458)
        Me.TabControl1.TabIndex = 5
        '
        'General
        '
        Me.General.AccessibleName = "tabGeneral"
        Me.General.BackColor = System.Drawing.SystemColors.Control
        Me.General.Controls.Add(Me.GroupBox2)
        Me.General.Location = New System.Drawing.Point(4, 27)
        Me.General.Name = "General"
        Me.General.Padding = New System.Windows.Forms.Padding(3)
        Me.General.Size = New System.Drawing.Size(684, 427)
        Me.General.TabIndex = 0
        Me.General.Text = "Input"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(678, 421)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 64.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 108.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 432.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label11, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label18, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblDomain, 2, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label19, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.txtTaskDesc, 2, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 1, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.txtPassword, 2, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.GroupBox3, 2, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.txtTaskName, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label12, 0, 2)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 69.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 37.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(672, 402)
        Me.TableLayoutPanel2.TabIndex = 11
        '
        'Label18
        '
        Me.Label18.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(128, 11)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(41, 13)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "Name :"
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(91, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "System Name :"
        '
        'lblDomain
        '
        Me.lblDomain.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblDomain.AutoSize = True
        Me.lblDomain.Location = New System.Drawing.Point(175, 41)
        Me.lblDomain.Name = "lblDomain"
        Me.lblDomain.Size = New System.Drawing.Size(59, 13)
        Me.lblDomain.TabIndex = 11
        Me.lblDomain.TabStop = True
        Me.lblDomain.Text = "LinkLabel1"
        '
        'Label19
        '
        Me.Label19.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(76, 88)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(93, 13)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "Task Description :"
        '
        'txtTaskDesc
        '
        Me.txtTaskDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTaskDesc.Location = New System.Drawing.Point(175, 63)
        Me.txtTaskDesc.Multiline = True
        Me.txtTaskDesc.Name = "txtTaskDesc"
        Me.txtTaskDesc.Size = New System.Drawing.Size(366, 61)
        Me.txtTaskDesc.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(73, 141)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "System Password :"
        Me.Label2.Visible = False
        '
        'txtPassword
        '
        Me.txtPassword.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtPassword.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPassword.Location = New System.Drawing.Point(175, 137)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(366, 20)
        Me.txtPassword.TabIndex = 15
        Me.txtPassword.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_General_Run_with_highest_privileges)
        Me.GroupBox3.Controls.Add(Me.Chk_Generak_Dont_Store_Password)
        Me.GroupBox3.Controls.Add(Me.rb_General_When_user_loggen_on_or_not)
        Me.GroupBox3.Controls.Add(Me.rb_General_When_user_logged_on)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.Location = New System.Drawing.Point(175, 169)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(426, 230)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Visible = False
        '
        'Chk_General_Run_with_highest_privileges
        '
        Me.Chk_General_Run_with_highest_privileges.AutoSize = True
        Me.Chk_General_Run_with_highest_privileges.Checked = True
        Me.Chk_General_Run_with_highest_privileges.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_General_Run_with_highest_privileges.Location = New System.Drawing.Point(7, 119)
        Me.Chk_General_Run_with_highest_privileges.Name = "Chk_General_Run_with_highest_privileges"
        Me.Chk_General_Run_with_highest_privileges.Size = New System.Drawing.Size(152, 17)
        Me.Chk_General_Run_with_highest_privileges.TabIndex = 3
        Me.Chk_General_Run_with_highest_privileges.Text = "Run with highest privileges"
        Me.Chk_General_Run_with_highest_privileges.UseVisualStyleBackColor = True
        '
        'Chk_Generak_Dont_Store_Password
        '
        Me.Chk_Generak_Dont_Store_Password.AutoSize = True
        Me.Chk_Generak_Dont_Store_Password.Location = New System.Drawing.Point(38, 79)
        Me.Chk_Generak_Dont_Store_Password.Name = "Chk_Generak_Dont_Store_Password"
        Me.Chk_Generak_Dont_Store_Password.Size = New System.Drawing.Size(307, 30)
        Me.Chk_Generak_Dont_Store_Password.TabIndex = 2
        Me.Chk_Generak_Dont_Store_Password.Text = "Do not store password. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "The task will only have access to local computer reso" & _
    "urces."
        Me.Chk_Generak_Dont_Store_Password.UseVisualStyleBackColor = True
        '
        'rb_General_When_user_loggen_on_or_not
        '
        Me.rb_General_When_user_loggen_on_or_not.AutoSize = True
        Me.rb_General_When_user_loggen_on_or_not.Checked = True
        Me.rb_General_When_user_loggen_on_or_not.Location = New System.Drawing.Point(6, 53)
        Me.rb_General_When_user_loggen_on_or_not.Name = "rb_General_When_user_loggen_on_or_not"
        Me.rb_General_When_user_loggen_on_or_not.Size = New System.Drawing.Size(199, 17)
        Me.rb_General_When_user_loggen_on_or_not.TabIndex = 1
        Me.rb_General_When_user_loggen_on_or_not.TabStop = True
        Me.rb_General_When_user_loggen_on_or_not.Text = "Run whether user is logged on or not"
        Me.rb_General_When_user_loggen_on_or_not.UseVisualStyleBackColor = True
        '
        'rb_General_When_user_logged_on
        '
        Me.rb_General_When_user_logged_on.AutoSize = True
        Me.rb_General_When_user_logged_on.Location = New System.Drawing.Point(6, 19)
        Me.rb_General_When_user_logged_on.Name = "rb_General_When_user_logged_on"
        Me.rb_General_When_user_logged_on.Size = New System.Drawing.Size(181, 17)
        Me.rb_General_When_user_logged_on.TabIndex = 0
        Me.rb_General_When_user_logged_on.Text = "Run Only when user is logged on"
        Me.rb_General_When_user_logged_on.UseVisualStyleBackColor = True
        '
        'txtTaskName
        '
        Me.txtTaskName.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.txtTaskName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTaskName.Enabled = False
        Me.txtTaskName.Location = New System.Drawing.Point(175, 7)
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.Size = New System.Drawing.Size(366, 20)
        Me.txtTaskName.TabIndex = 4
        '
        'Triggers
        '
        Me.Triggers.BackColor = System.Drawing.SystemColors.Window
        Me.Triggers.Controls.Add(Me.GrpBoxGroupOn)
        Me.Triggers.Location = New System.Drawing.Point(4, 27)
        Me.Triggers.Name = "Triggers"
        Me.Triggers.Size = New System.Drawing.Size(684, 427)
        Me.Triggers.TabIndex = 2
        Me.Triggers.Text = "Triggers"
        '
        'GrpBoxGroupOn
        '
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox5)
        Me.GrpBoxGroupOn.Controls.Add(Me.Grp_Triggers_Advance_Settings)
        Me.GrpBoxGroupOn.Controls.Add(Me.GroupBox4)
        Me.GrpBoxGroupOn.Controls.Add(Me.cbo_Triggers_Task_Type)
        Me.GrpBoxGroupOn.Controls.Add(Me.Lbl_Triggers_Task_type)
        Me.GrpBoxGroupOn.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpBoxGroupOn.Location = New System.Drawing.Point(0, 0)
        Me.GrpBoxGroupOn.Name = "GrpBoxGroupOn"
        Me.GrpBoxGroupOn.Size = New System.Drawing.Size(684, 427)
        Me.GrpBoxGroupOn.TabIndex = 2
        Me.GrpBoxGroupOn.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.rb_Triggers_One_Time)
        Me.GroupBox5.Controls.Add(Me.rb_Triggers_Daily)
        Me.GroupBox5.Controls.Add(Me.rb_Triggers_Weekly)
        Me.GroupBox5.Controls.Add(Me.rb_Triggers_Monthly)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 46)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(137, 194)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Select Option"
        '
        'rb_Triggers_One_Time
        '
        Me.rb_Triggers_One_Time.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rb_Triggers_One_Time.AutoSize = True
        Me.rb_Triggers_One_Time.Location = New System.Drawing.Point(8, 28)
        Me.rb_Triggers_One_Time.Name = "rb_Triggers_One_Time"
        Me.rb_Triggers_One_Time.Size = New System.Drawing.Size(71, 17)
        Me.rb_Triggers_One_Time.TabIndex = 4
        Me.rb_Triggers_One_Time.Text = "One Time"
        Me.rb_Triggers_One_Time.UseVisualStyleBackColor = True
        '
        'rb_Triggers_Daily
        '
        Me.rb_Triggers_Daily.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rb_Triggers_Daily.AutoSize = True
        Me.rb_Triggers_Daily.Location = New System.Drawing.Point(8, 68)
        Me.rb_Triggers_Daily.Name = "rb_Triggers_Daily"
        Me.rb_Triggers_Daily.Size = New System.Drawing.Size(48, 17)
        Me.rb_Triggers_Daily.TabIndex = 1
        Me.rb_Triggers_Daily.Text = "Daily"
        Me.rb_Triggers_Daily.UseVisualStyleBackColor = True
        '
        'rb_Triggers_Weekly
        '
        Me.rb_Triggers_Weekly.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rb_Triggers_Weekly.AutoSize = True
        Me.rb_Triggers_Weekly.Location = New System.Drawing.Point(8, 106)
        Me.rb_Triggers_Weekly.Name = "rb_Triggers_Weekly"
        Me.rb_Triggers_Weekly.Size = New System.Drawing.Size(61, 17)
        Me.rb_Triggers_Weekly.TabIndex = 2
        Me.rb_Triggers_Weekly.Text = "Weekly"
        Me.rb_Triggers_Weekly.UseVisualStyleBackColor = True
        '
        'rb_Triggers_Monthly
        '
        Me.rb_Triggers_Monthly.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rb_Triggers_Monthly.AutoSize = True
        Me.rb_Triggers_Monthly.Location = New System.Drawing.Point(7, 141)
        Me.rb_Triggers_Monthly.Name = "rb_Triggers_Monthly"
        Me.rb_Triggers_Monthly.Size = New System.Drawing.Size(62, 17)
        Me.rb_Triggers_Monthly.TabIndex = 3
        Me.rb_Triggers_Monthly.Text = "Monthly"
        Me.rb_Triggers_Monthly.UseVisualStyleBackColor = True
        '
        'Grp_Triggers_Advance_Settings
        '
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.chk_Triggers_Advanced_Settings_Enabled)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.DT_Triggers_Advanced_Settings_Expire_Time)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.DT_Triggers_Advanced_Settings_Expire_Date)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.chk_Triggers_advanced_settings_expire)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.cbo_triggers_advanced_stop_task_time)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.chk_triggers_advanced_settings_stop_task)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.chk_triggers_advanced_settings_stop_repeat_task)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.cbo_Triggers_advance_settings_repeat_duration)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.Label5)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.cbo_Triggers_advanced_settings_repeat_time)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.Chk_Triggers_Advanced_Settings_Repeat_task)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.Cbo_Triggers_Advance_settings_Delay_Time)
        Me.Grp_Triggers_Advance_Settings.Controls.Add(Me.chk_Triggers_advanced_settings_Delay_task)
        Me.Grp_Triggers_Advance_Settings.Location = New System.Drawing.Point(149, 246)
        Me.Grp_Triggers_Advance_Settings.Name = "Grp_Triggers_Advance_Settings"
        Me.Grp_Triggers_Advance_Settings.Size = New System.Drawing.Size(532, 178)
        Me.Grp_Triggers_Advance_Settings.TabIndex = 1
        Me.Grp_Triggers_Advance_Settings.TabStop = False
        Me.Grp_Triggers_Advance_Settings.Text = "Advanced Settings"
        '
        'chk_Triggers_Advanced_Settings_Enabled
        '
        Me.chk_Triggers_Advanced_Settings_Enabled.AutoSize = True
        Me.chk_Triggers_Advanced_Settings_Enabled.Location = New System.Drawing.Point(14, 156)
        Me.chk_Triggers_Advanced_Settings_Enabled.Name = "chk_Triggers_Advanced_Settings_Enabled"
        Me.chk_Triggers_Advanced_Settings_Enabled.Size = New System.Drawing.Size(65, 17)
        Me.chk_Triggers_Advanced_Settings_Enabled.TabIndex = 12
        Me.chk_Triggers_Advanced_Settings_Enabled.Text = "Enabled"
        Me.chk_Triggers_Advanced_Settings_Enabled.UseVisualStyleBackColor = True
        '
        'DT_Triggers_Advanced_Settings_Expire_Time
        '
        Me.DT_Triggers_Advanced_Settings_Expire_Time.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DT_Triggers_Advanced_Settings_Expire_Time.Location = New System.Drawing.Point(203, 124)
        Me.DT_Triggers_Advanced_Settings_Expire_Time.Name = "DT_Triggers_Advanced_Settings_Expire_Time"
        Me.DT_Triggers_Advanced_Settings_Expire_Time.ShowUpDown = True
        Me.DT_Triggers_Advanced_Settings_Expire_Time.Size = New System.Drawing.Size(78, 20)
        Me.DT_Triggers_Advanced_Settings_Expire_Time.TabIndex = 11
        Me.DT_Triggers_Advanced_Settings_Expire_Time.Value = New Date(2018, 6, 6, 13, 13, 21, 0)
        '
        'DT_Triggers_Advanced_Settings_Expire_Date
        '
        Me.DT_Triggers_Advanced_Settings_Expire_Date.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DT_Triggers_Advanced_Settings_Expire_Date.Location = New System.Drawing.Point(87, 124)
        Me.DT_Triggers_Advanced_Settings_Expire_Date.Name = "DT_Triggers_Advanced_Settings_Expire_Date"
        Me.DT_Triggers_Advanced_Settings_Expire_Date.Size = New System.Drawing.Size(94, 20)
        Me.DT_Triggers_Advanced_Settings_Expire_Date.TabIndex = 10
        '
        'chk_Triggers_advanced_settings_expire
        '
        Me.chk_Triggers_advanced_settings_expire.AutoSize = True
        Me.chk_Triggers_advanced_settings_expire.Location = New System.Drawing.Point(15, 127)
        Me.chk_Triggers_advanced_settings_expire.Name = "chk_Triggers_advanced_settings_expire"
        Me.chk_Triggers_advanced_settings_expire.Size = New System.Drawing.Size(64, 17)
        Me.chk_Triggers_advanced_settings_expire.TabIndex = 9
        Me.chk_Triggers_advanced_settings_expire.Text = "Expire : "
        Me.chk_Triggers_advanced_settings_expire.UseVisualStyleBackColor = True
        '
        'cbo_triggers_advanced_stop_task_time
        '
        Me.cbo_triggers_advanced_stop_task_time.FormattingEnabled = True
        Me.cbo_triggers_advanced_stop_task_time.Location = New System.Drawing.Point(231, 92)
        Me.cbo_triggers_advanced_stop_task_time.Name = "cbo_triggers_advanced_stop_task_time"
        Me.cbo_triggers_advanced_stop_task_time.Size = New System.Drawing.Size(121, 21)
        Me.cbo_triggers_advanced_stop_task_time.TabIndex = 8
        '
        'chk_triggers_advanced_settings_stop_task
        '
        Me.chk_triggers_advanced_settings_stop_task.AutoSize = True
        Me.chk_triggers_advanced_settings_stop_task.Location = New System.Drawing.Point(15, 94)
        Me.chk_triggers_advanced_settings_stop_task.Name = "chk_triggers_advanced_settings_stop_task"
        Me.chk_triggers_advanced_settings_stop_task.Size = New System.Drawing.Size(172, 17)
        Me.chk_triggers_advanced_settings_stop_task.TabIndex = 7
        Me.chk_triggers_advanced_settings_stop_task.Text = "Stop task if it runs longer than :"
        Me.chk_triggers_advanced_settings_stop_task.UseVisualStyleBackColor = True
        '
        'chk_triggers_advanced_settings_stop_repeat_task
        '
        Me.chk_triggers_advanced_settings_stop_repeat_task.AutoSize = True
        Me.chk_triggers_advanced_settings_stop_repeat_task.Location = New System.Drawing.Point(60, 71)
        Me.chk_triggers_advanced_settings_stop_repeat_task.Name = "chk_triggers_advanced_settings_stop_repeat_task"
        Me.chk_triggers_advanced_settings_stop_repeat_task.Size = New System.Drawing.Size(259, 17)
        Me.chk_triggers_advanced_settings_stop_repeat_task.TabIndex = 6
        Me.chk_triggers_advanced_settings_stop_repeat_task.Text = "Stop all running tasks at end of repitetion duration"
        Me.chk_triggers_advanced_settings_stop_repeat_task.UseVisualStyleBackColor = True
        '
        'cbo_Triggers_advance_settings_repeat_duration
        '
        Me.cbo_Triggers_advance_settings_repeat_duration.FormattingEnabled = True
        Me.cbo_Triggers_advance_settings_repeat_duration.Location = New System.Drawing.Point(383, 46)
        Me.cbo_Triggers_advance_settings_repeat_duration.Name = "cbo_Triggers_advance_settings_repeat_duration"
        Me.cbo_Triggers_advance_settings_repeat_duration.Size = New System.Drawing.Size(121, 21)
        Me.cbo_Triggers_advance_settings_repeat_duration.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(276, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "For the duration of :"
        '
        'cbo_Triggers_advanced_settings_repeat_time
        '
        Me.cbo_Triggers_advanced_settings_repeat_time.FormattingEnabled = True
        Me.cbo_Triggers_advanced_settings_repeat_time.Location = New System.Drawing.Point(149, 44)
        Me.cbo_Triggers_advanced_settings_repeat_time.Name = "cbo_Triggers_advanced_settings_repeat_time"
        Me.cbo_Triggers_advanced_settings_repeat_time.Size = New System.Drawing.Size(121, 21)
        Me.cbo_Triggers_advanced_settings_repeat_time.TabIndex = 3
        '
        'Chk_Triggers_Advanced_Settings_Repeat_task
        '
        Me.Chk_Triggers_Advanced_Settings_Repeat_task.AutoSize = True
        Me.Chk_Triggers_Advanced_Settings_Repeat_task.Location = New System.Drawing.Point(15, 48)
        Me.Chk_Triggers_Advanced_Settings_Repeat_task.Name = "Chk_Triggers_Advanced_Settings_Repeat_task"
        Me.Chk_Triggers_Advanced_Settings_Repeat_task.Size = New System.Drawing.Size(119, 17)
        Me.Chk_Triggers_Advanced_Settings_Repeat_task.TabIndex = 2
        Me.Chk_Triggers_Advanced_Settings_Repeat_task.Text = "Repeat task every :"
        Me.Chk_Triggers_Advanced_Settings_Repeat_task.UseVisualStyleBackColor = True
        '
        'Cbo_Triggers_Advance_settings_Delay_Time
        '
        Me.Cbo_Triggers_Advance_settings_Delay_Time.FormattingEnabled = True
        Me.Cbo_Triggers_Advance_settings_Delay_Time.Location = New System.Drawing.Point(231, 17)
        Me.Cbo_Triggers_Advance_settings_Delay_Time.Name = "Cbo_Triggers_Advance_settings_Delay_Time"
        Me.Cbo_Triggers_Advance_settings_Delay_Time.Size = New System.Drawing.Size(121, 21)
        Me.Cbo_Triggers_Advance_settings_Delay_Time.TabIndex = 1
        '
        'chk_Triggers_advanced_settings_Delay_task
        '
        Me.chk_Triggers_advanced_settings_Delay_task.AutoSize = True
        Me.chk_Triggers_advanced_settings_Delay_task.Location = New System.Drawing.Point(15, 19)
        Me.chk_Triggers_advanced_settings_Delay_task.Name = "chk_Triggers_advanced_settings_Delay_task"
        Me.chk_Triggers_advanced_settings_Delay_task.Size = New System.Drawing.Size(190, 17)
        Me.chk_Triggers_advanced_settings_Delay_task.TabIndex = 0
        Me.chk_Triggers_advanced_settings_Delay_task.Text = "Delay task for up to (random delay)"
        Me.chk_Triggers_advanced_settings_Delay_task.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.DT_Triggers_StartTime)
        Me.GroupBox4.Controls.Add(Me.DT_Triggers_StartDate)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Grp_Triggers_Weekly)
        Me.GroupBox4.Location = New System.Drawing.Point(149, 46)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(532, 194)
        Me.GroupBox4.TabIndex = 0
        Me.GroupBox4.TabStop = False
        '
        'DT_Triggers_StartTime
        '
        Me.DT_Triggers_StartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DT_Triggers_StartTime.Location = New System.Drawing.Point(216, 14)
        Me.DT_Triggers_StartTime.Name = "DT_Triggers_StartTime"
        Me.DT_Triggers_StartTime.ShowUpDown = True
        Me.DT_Triggers_StartTime.Size = New System.Drawing.Size(78, 20)
        Me.DT_Triggers_StartTime.TabIndex = 2
        Me.DT_Triggers_StartTime.Value = New Date(2018, 6, 6, 13, 13, 21, 0)
        '
        'DT_Triggers_StartDate
        '
        Me.DT_Triggers_StartDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DT_Triggers_StartDate.Location = New System.Drawing.Point(100, 14)
        Me.DT_Triggers_StartDate.Name = "DT_Triggers_StartDate"
        Me.DT_Triggers_StartDate.Size = New System.Drawing.Size(94, 20)
        Me.DT_Triggers_StartDate.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(30, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Start Date : "
        '
        'Grp_Triggers_Weekly
        '
        Me.Grp_Triggers_Weekly.Controls.Add(Me.Grp_Triggers_Monthly)
        Me.Grp_Triggers_Weekly.Controls.Add(Me.txt_Triggers_OneTime_Recur_Days_Value)
        Me.Grp_Triggers_Weekly.Controls.Add(Me.lbl_Triggers_OneTime_Recur_2)
        Me.Grp_Triggers_Weekly.Controls.Add(Me.lbl_Triggers_OneTime_Recur_1)
        Me.Grp_Triggers_Weekly.Controls.Add(Me.Grp_Triggers_WeekDays)
        Me.Grp_Triggers_Weekly.Location = New System.Drawing.Point(6, 40)
        Me.Grp_Triggers_Weekly.Name = "Grp_Triggers_Weekly"
        Me.Grp_Triggers_Weekly.Size = New System.Drawing.Size(520, 135)
        Me.Grp_Triggers_Weekly.TabIndex = 3
        Me.Grp_Triggers_Weekly.TabStop = False
        '
        'Grp_Triggers_Monthly
        '
        Me.Grp_Triggers_Monthly.Controls.Add(Me.MSaturday)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.MFriday)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.MWednesday)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.MSunday)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.MTuesday)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Last)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.MThursday)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day27)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Fourth)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.MMonday)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Third)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.rb_Triggers_Monthly_on)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day23)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Second)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.rb_Triggers_Monthly_Day)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.First)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day26)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxJuly)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day25)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxMay)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day30)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxMarch)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day28)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxDecember)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day31)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxNovember)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day29)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxOctober)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day24)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxSeptember)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day16)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxAugust)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day12)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxJune)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day15)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxApril)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day14)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxFeb)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day21)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.CheckBoxJan)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day19)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Label9)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day17)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day22)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day1)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day20)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day2)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day18)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day7)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day13)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day9)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day5)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day11)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day6)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day4)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day8)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day3)
        Me.Grp_Triggers_Monthly.Controls.Add(Me.Day10)
        Me.Grp_Triggers_Monthly.Location = New System.Drawing.Point(1, 0)
        Me.Grp_Triggers_Monthly.Name = "Grp_Triggers_Monthly"
        Me.Grp_Triggers_Monthly.Size = New System.Drawing.Size(513, 145)
        Me.Grp_Triggers_Monthly.TabIndex = 25
        Me.Grp_Triggers_Monthly.TabStop = False
        '
        'MSaturday
        '
        Me.MSaturday.AutoSize = True
        Me.MSaturday.Enabled = False
        Me.MSaturday.Location = New System.Drawing.Point(240, 210)
        Me.MSaturday.Name = "MSaturday"
        Me.MSaturday.Size = New System.Drawing.Size(68, 17)
        Me.MSaturday.TabIndex = 167
        Me.MSaturday.Text = "Saturday"
        Me.MSaturday.UseVisualStyleBackColor = True
        '
        'MFriday
        '
        Me.MFriday.AutoSize = True
        Me.MFriday.Enabled = False
        Me.MFriday.Location = New System.Drawing.Point(170, 212)
        Me.MFriday.Name = "MFriday"
        Me.MFriday.Size = New System.Drawing.Size(54, 17)
        Me.MFriday.TabIndex = 168
        Me.MFriday.Text = "Friday"
        Me.MFriday.UseVisualStyleBackColor = True
        '
        'MWednesday
        '
        Me.MWednesday.AutoSize = True
        Me.MWednesday.Enabled = False
        Me.MWednesday.Location = New System.Drawing.Point(313, 187)
        Me.MWednesday.Name = "MWednesday"
        Me.MWednesday.Size = New System.Drawing.Size(83, 17)
        Me.MWednesday.TabIndex = 165
        Me.MWednesday.Text = "Wednesday"
        Me.MWednesday.UseVisualStyleBackColor = True
        '
        'MSunday
        '
        Me.MSunday.AutoSize = True
        Me.MSunday.Enabled = False
        Me.MSunday.Location = New System.Drawing.Point(87, 187)
        Me.MSunday.Name = "MSunday"
        Me.MSunday.Size = New System.Drawing.Size(62, 17)
        Me.MSunday.TabIndex = 169
        Me.MSunday.Text = "Sunday"
        Me.MSunday.UseVisualStyleBackColor = True
        '
        'MTuesday
        '
        Me.MTuesday.AutoSize = True
        Me.MTuesday.Enabled = False
        Me.MTuesday.Location = New System.Drawing.Point(240, 187)
        Me.MTuesday.Name = "MTuesday"
        Me.MTuesday.Size = New System.Drawing.Size(67, 17)
        Me.MTuesday.TabIndex = 163
        Me.MTuesday.Text = "Tuesday"
        Me.MTuesday.UseVisualStyleBackColor = True
        '
        'Last
        '
        Me.Last.AutoSize = True
        Me.Last.Enabled = False
        Me.Last.Location = New System.Drawing.Point(354, 151)
        Me.Last.Name = "Last"
        Me.Last.Size = New System.Drawing.Size(46, 17)
        Me.Last.TabIndex = 172
        Me.Last.Text = "Last"
        Me.Last.UseVisualStyleBackColor = True
        '
        'MThursday
        '
        Me.MThursday.AutoSize = True
        Me.MThursday.Enabled = False
        Me.MThursday.Location = New System.Drawing.Point(87, 212)
        Me.MThursday.Name = "MThursday"
        Me.MThursday.Size = New System.Drawing.Size(70, 17)
        Me.MThursday.TabIndex = 166
        Me.MThursday.Text = "Thursday"
        Me.MThursday.UseVisualStyleBackColor = True
        '
        'Day27
        '
        Me.Day27.AutoSize = True
        Me.Day27.Enabled = False
        Me.Day27.Location = New System.Drawing.Point(238, 120)
        Me.Day27.Name = "Day27"
        Me.Day27.Size = New System.Drawing.Size(38, 17)
        Me.Day27.TabIndex = 97
        Me.Day27.Text = "27"
        Me.Day27.UseVisualStyleBackColor = True
        '
        'Fourth
        '
        Me.Fourth.AutoSize = True
        Me.Fourth.Enabled = False
        Me.Fourth.Location = New System.Drawing.Point(286, 151)
        Me.Fourth.Name = "Fourth"
        Me.Fourth.Size = New System.Drawing.Size(56, 17)
        Me.Fourth.TabIndex = 170
        Me.Fourth.Text = "Fourth"
        Me.Fourth.UseVisualStyleBackColor = True
        '
        'MMonday
        '
        Me.MMonday.AutoSize = True
        Me.MMonday.Checked = True
        Me.MMonday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MMonday.Enabled = False
        Me.MMonday.Location = New System.Drawing.Point(170, 187)
        Me.MMonday.Name = "MMonday"
        Me.MMonday.Size = New System.Drawing.Size(64, 17)
        Me.MMonday.TabIndex = 164
        Me.MMonday.Text = "Monday"
        Me.MMonday.UseVisualStyleBackColor = True
        '
        'Third
        '
        Me.Third.AutoSize = True
        Me.Third.Enabled = False
        Me.Third.Location = New System.Drawing.Point(221, 151)
        Me.Third.Name = "Third"
        Me.Third.Size = New System.Drawing.Size(50, 17)
        Me.Third.TabIndex = 171
        Me.Third.Text = "Third"
        Me.Third.UseVisualStyleBackColor = True
        '
        'rb_Triggers_Monthly_on
        '
        Me.rb_Triggers_Monthly_on.AutoSize = True
        Me.rb_Triggers_Monthly_on.Location = New System.Drawing.Point(12, 150)
        Me.rb_Triggers_Monthly_on.Name = "rb_Triggers_Monthly_on"
        Me.rb_Triggers_Monthly_on.Size = New System.Drawing.Size(39, 17)
        Me.rb_Triggers_Monthly_on.TabIndex = 68
        Me.rb_Triggers_Monthly_on.Text = "On"
        Me.rb_Triggers_Monthly_on.UseVisualStyleBackColor = True
        '
        'Day23
        '
        Me.Day23.AutoSize = True
        Me.Day23.Enabled = False
        Me.Day23.Location = New System.Drawing.Point(84, 120)
        Me.Day23.Name = "Day23"
        Me.Day23.Size = New System.Drawing.Size(38, 17)
        Me.Day23.TabIndex = 96
        Me.Day23.Text = "23"
        Me.Day23.UseVisualStyleBackColor = True
        '
        'Second
        '
        Me.Second.AutoSize = True
        Me.Second.Enabled = False
        Me.Second.Location = New System.Drawing.Point(145, 151)
        Me.Second.Name = "Second"
        Me.Second.Size = New System.Drawing.Size(63, 17)
        Me.Second.TabIndex = 169
        Me.Second.Text = "Second"
        Me.Second.UseVisualStyleBackColor = True
        '
        'rb_Triggers_Monthly_Day
        '
        Me.rb_Triggers_Monthly_Day.AutoSize = True
        Me.rb_Triggers_Monthly_Day.Location = New System.Drawing.Point(12, 73)
        Me.rb_Triggers_Monthly_Day.Name = "rb_Triggers_Monthly_Day"
        Me.rb_Triggers_Monthly_Day.Size = New System.Drawing.Size(49, 17)
        Me.rb_Triggers_Monthly_Day.TabIndex = 26
        Me.rb_Triggers_Monthly_Day.Text = "Days"
        Me.rb_Triggers_Monthly_Day.UseVisualStyleBackColor = True
        '
        'First
        '
        Me.First.AutoSize = True
        Me.First.Checked = True
        Me.First.CheckState = System.Windows.Forms.CheckState.Checked
        Me.First.Enabled = False
        Me.First.Location = New System.Drawing.Point(87, 151)
        Me.First.Name = "First"
        Me.First.Size = New System.Drawing.Size(45, 17)
        Me.First.TabIndex = 168
        Me.First.Text = "First"
        Me.First.UseVisualStyleBackColor = True
        '
        'Day26
        '
        Me.Day26.AutoSize = True
        Me.Day26.Enabled = False
        Me.Day26.Location = New System.Drawing.Point(198, 120)
        Me.Day26.Name = "Day26"
        Me.Day26.Size = New System.Drawing.Size(38, 17)
        Me.Day26.TabIndex = 95
        Me.Day26.Text = "26"
        Me.Day26.UseVisualStyleBackColor = True
        '
        'CheckBoxJuly
        '
        Me.CheckBoxJuly.AutoSize = True
        Me.CheckBoxJuly.Location = New System.Drawing.Point(424, 16)
        Me.CheckBoxJuly.Name = "CheckBoxJuly"
        Me.CheckBoxJuly.Size = New System.Drawing.Size(44, 17)
        Me.CheckBoxJuly.TabIndex = 25
        Me.CheckBoxJuly.Text = "July"
        Me.CheckBoxJuly.UseVisualStyleBackColor = True
        '
        'Day25
        '
        Me.Day25.AutoSize = True
        Me.Day25.Enabled = False
        Me.Day25.Location = New System.Drawing.Point(160, 120)
        Me.Day25.Name = "Day25"
        Me.Day25.Size = New System.Drawing.Size(38, 17)
        Me.Day25.TabIndex = 94
        Me.Day25.Text = "25"
        Me.Day25.UseVisualStyleBackColor = True
        '
        'CheckBoxMay
        '
        Me.CheckBoxMay.AutoSize = True
        Me.CheckBoxMay.Location = New System.Drawing.Point(320, 15)
        Me.CheckBoxMay.Name = "CheckBoxMay"
        Me.CheckBoxMay.Size = New System.Drawing.Size(46, 17)
        Me.CheckBoxMay.TabIndex = 24
        Me.CheckBoxMay.Text = "May"
        Me.CheckBoxMay.UseVisualStyleBackColor = True
        '
        'Day30
        '
        Me.Day30.AutoSize = True
        Me.Day30.Enabled = False
        Me.Day30.Location = New System.Drawing.Point(352, 120)
        Me.Day30.Name = "Day30"
        Me.Day30.Size = New System.Drawing.Size(38, 17)
        Me.Day30.TabIndex = 93
        Me.Day30.Text = "30"
        Me.Day30.UseVisualStyleBackColor = True
        '
        'CheckBoxMarch
        '
        Me.CheckBoxMarch.AutoSize = True
        Me.CheckBoxMarch.Location = New System.Drawing.Point(208, 15)
        Me.CheckBoxMarch.Name = "CheckBoxMarch"
        Me.CheckBoxMarch.Size = New System.Drawing.Size(56, 17)
        Me.CheckBoxMarch.TabIndex = 23
        Me.CheckBoxMarch.Text = "March"
        Me.CheckBoxMarch.UseVisualStyleBackColor = True
        '
        'Day28
        '
        Me.Day28.AutoSize = True
        Me.Day28.Enabled = False
        Me.Day28.Location = New System.Drawing.Point(276, 120)
        Me.Day28.Name = "Day28"
        Me.Day28.Size = New System.Drawing.Size(38, 17)
        Me.Day28.TabIndex = 92
        Me.Day28.Text = "28"
        Me.Day28.UseVisualStyleBackColor = True
        '
        'CheckBoxDecember
        '
        Me.CheckBoxDecember.AutoSize = True
        Me.CheckBoxDecember.Location = New System.Drawing.Point(401, 38)
        Me.CheckBoxDecember.Name = "CheckBoxDecember"
        Me.CheckBoxDecember.Size = New System.Drawing.Size(75, 17)
        Me.CheckBoxDecember.TabIndex = 22
        Me.CheckBoxDecember.Text = "December"
        Me.CheckBoxDecember.UseVisualStyleBackColor = True
        '
        'Day31
        '
        Me.Day31.AutoSize = True
        Me.Day31.Enabled = False
        Me.Day31.Location = New System.Drawing.Point(390, 120)
        Me.Day31.Name = "Day31"
        Me.Day31.Size = New System.Drawing.Size(38, 17)
        Me.Day31.TabIndex = 91
        Me.Day31.Text = "31"
        Me.Day31.UseVisualStyleBackColor = True
        '
        'CheckBoxNovember
        '
        Me.CheckBoxNovember.AutoSize = True
        Me.CheckBoxNovember.Location = New System.Drawing.Point(320, 38)
        Me.CheckBoxNovember.Name = "CheckBoxNovember"
        Me.CheckBoxNovember.Size = New System.Drawing.Size(75, 17)
        Me.CheckBoxNovember.TabIndex = 21
        Me.CheckBoxNovember.Text = "November"
        Me.CheckBoxNovember.UseVisualStyleBackColor = True
        '
        'Day29
        '
        Me.Day29.AutoSize = True
        Me.Day29.Enabled = False
        Me.Day29.Location = New System.Drawing.Point(314, 120)
        Me.Day29.Name = "Day29"
        Me.Day29.Size = New System.Drawing.Size(38, 17)
        Me.Day29.TabIndex = 90
        Me.Day29.Text = "29"
        Me.Day29.UseVisualStyleBackColor = True
        '
        'CheckBoxOctober
        '
        Me.CheckBoxOctober.AutoSize = True
        Me.CheckBoxOctober.Location = New System.Drawing.Point(250, 38)
        Me.CheckBoxOctober.Name = "CheckBoxOctober"
        Me.CheckBoxOctober.Size = New System.Drawing.Size(64, 17)
        Me.CheckBoxOctober.TabIndex = 20
        Me.CheckBoxOctober.Text = "October"
        Me.CheckBoxOctober.UseVisualStyleBackColor = True
        '
        'Day24
        '
        Me.Day24.AutoSize = True
        Me.Day24.Enabled = False
        Me.Day24.Location = New System.Drawing.Point(122, 120)
        Me.Day24.Name = "Day24"
        Me.Day24.Size = New System.Drawing.Size(38, 17)
        Me.Day24.TabIndex = 89
        Me.Day24.Text = "24"
        Me.Day24.UseVisualStyleBackColor = True
        '
        'CheckBoxSeptember
        '
        Me.CheckBoxSeptember.AutoSize = True
        Me.CheckBoxSeptember.Location = New System.Drawing.Point(161, 38)
        Me.CheckBoxSeptember.Name = "CheckBoxSeptember"
        Me.CheckBoxSeptember.Size = New System.Drawing.Size(83, 17)
        Me.CheckBoxSeptember.TabIndex = 19
        Me.CheckBoxSeptember.Text = "Sepetember"
        Me.CheckBoxSeptember.UseVisualStyleBackColor = True
        '
        'Day16
        '
        Me.Day16.AutoSize = True
        Me.Day16.Enabled = False
        Me.Day16.Location = New System.Drawing.Point(238, 97)
        Me.Day16.Name = "Day16"
        Me.Day16.Size = New System.Drawing.Size(38, 17)
        Me.Day16.TabIndex = 88
        Me.Day16.Text = "16"
        Me.Day16.UseVisualStyleBackColor = True
        '
        'CheckBoxAugust
        '
        Me.CheckBoxAugust.AutoSize = True
        Me.CheckBoxAugust.Location = New System.Drawing.Point(96, 38)
        Me.CheckBoxAugust.Name = "CheckBoxAugust"
        Me.CheckBoxAugust.Size = New System.Drawing.Size(59, 17)
        Me.CheckBoxAugust.TabIndex = 18
        Me.CheckBoxAugust.Text = "August"
        Me.CheckBoxAugust.UseVisualStyleBackColor = True
        '
        'Day12
        '
        Me.Day12.AutoSize = True
        Me.Day12.Enabled = False
        Me.Day12.Location = New System.Drawing.Point(84, 97)
        Me.Day12.Name = "Day12"
        Me.Day12.Size = New System.Drawing.Size(38, 17)
        Me.Day12.TabIndex = 87
        Me.Day12.Text = "12"
        Me.Day12.UseVisualStyleBackColor = True
        '
        'CheckBoxJune
        '
        Me.CheckBoxJune.AutoSize = True
        Me.CheckBoxJune.Location = New System.Drawing.Point(369, 15)
        Me.CheckBoxJune.Name = "CheckBoxJune"
        Me.CheckBoxJune.Size = New System.Drawing.Size(49, 17)
        Me.CheckBoxJune.TabIndex = 17
        Me.CheckBoxJune.Text = "June"
        Me.CheckBoxJune.UseVisualStyleBackColor = True
        '
        'Day15
        '
        Me.Day15.AutoSize = True
        Me.Day15.Enabled = False
        Me.Day15.Location = New System.Drawing.Point(198, 97)
        Me.Day15.Name = "Day15"
        Me.Day15.Size = New System.Drawing.Size(38, 17)
        Me.Day15.TabIndex = 86
        Me.Day15.Text = "15"
        Me.Day15.UseVisualStyleBackColor = True
        '
        'CheckBoxApril
        '
        Me.CheckBoxApril.AutoSize = True
        Me.CheckBoxApril.Location = New System.Drawing.Point(268, 15)
        Me.CheckBoxApril.Name = "CheckBoxApril"
        Me.CheckBoxApril.Size = New System.Drawing.Size(46, 17)
        Me.CheckBoxApril.TabIndex = 16
        Me.CheckBoxApril.Text = "April"
        Me.CheckBoxApril.UseVisualStyleBackColor = True
        '
        'Day14
        '
        Me.Day14.AutoSize = True
        Me.Day14.Enabled = False
        Me.Day14.Location = New System.Drawing.Point(160, 97)
        Me.Day14.Name = "Day14"
        Me.Day14.Size = New System.Drawing.Size(38, 17)
        Me.Day14.TabIndex = 85
        Me.Day14.Text = "14"
        Me.Day14.UseVisualStyleBackColor = True
        '
        'CheckBoxFeb
        '
        Me.CheckBoxFeb.AutoSize = True
        Me.CheckBoxFeb.Location = New System.Drawing.Point(135, 15)
        Me.CheckBoxFeb.Name = "CheckBoxFeb"
        Me.CheckBoxFeb.Size = New System.Drawing.Size(67, 17)
        Me.CheckBoxFeb.TabIndex = 15
        Me.CheckBoxFeb.Text = "February"
        Me.CheckBoxFeb.UseVisualStyleBackColor = True
        '
        'Day21
        '
        Me.Day21.AutoSize = True
        Me.Day21.Enabled = False
        Me.Day21.Location = New System.Drawing.Point(428, 97)
        Me.Day21.Name = "Day21"
        Me.Day21.Size = New System.Drawing.Size(38, 17)
        Me.Day21.TabIndex = 84
        Me.Day21.Text = "21"
        Me.Day21.UseVisualStyleBackColor = True
        '
        'CheckBoxJan
        '
        Me.CheckBoxJan.AutoSize = True
        Me.CheckBoxJan.Checked = True
        Me.CheckBoxJan.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxJan.Location = New System.Drawing.Point(66, 15)
        Me.CheckBoxJan.Name = "CheckBoxJan"
        Me.CheckBoxJan.Size = New System.Drawing.Size(63, 17)
        Me.CheckBoxJan.TabIndex = 14
        Me.CheckBoxJan.Text = "January"
        Me.CheckBoxJan.UseVisualStyleBackColor = True
        '
        'Day19
        '
        Me.Day19.AutoSize = True
        Me.Day19.Enabled = False
        Me.Day19.Location = New System.Drawing.Point(352, 97)
        Me.Day19.Name = "Day19"
        Me.Day19.Size = New System.Drawing.Size(38, 17)
        Me.Day19.TabIndex = 83
        Me.Day19.Text = "19"
        Me.Day19.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(48, 13)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "Months :"
        '
        'Day17
        '
        Me.Day17.AutoSize = True
        Me.Day17.Enabled = False
        Me.Day17.Location = New System.Drawing.Point(276, 97)
        Me.Day17.Name = "Day17"
        Me.Day17.Size = New System.Drawing.Size(38, 17)
        Me.Day17.TabIndex = 82
        Me.Day17.Text = "17"
        Me.Day17.UseVisualStyleBackColor = True
        '
        'Day22
        '
        Me.Day22.AutoSize = True
        Me.Day22.Enabled = False
        Me.Day22.Location = New System.Drawing.Point(472, 97)
        Me.Day22.Name = "Day22"
        Me.Day22.Size = New System.Drawing.Size(38, 17)
        Me.Day22.TabIndex = 81
        Me.Day22.Text = "22"
        Me.Day22.UseVisualStyleBackColor = True
        '
        'Day1
        '
        Me.Day1.AutoSize = True
        Me.Day1.Checked = True
        Me.Day1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Day1.Enabled = False
        Me.Day1.Location = New System.Drawing.Point(84, 74)
        Me.Day1.Name = "Day1"
        Me.Day1.Size = New System.Drawing.Size(32, 17)
        Me.Day1.TabIndex = 76
        Me.Day1.Text = "1"
        Me.Day1.UseVisualStyleBackColor = True
        '
        'Day20
        '
        Me.Day20.AutoSize = True
        Me.Day20.Enabled = False
        Me.Day20.Location = New System.Drawing.Point(390, 97)
        Me.Day20.Name = "Day20"
        Me.Day20.Size = New System.Drawing.Size(38, 17)
        Me.Day20.TabIndex = 80
        Me.Day20.Text = "20"
        Me.Day20.UseVisualStyleBackColor = True
        '
        'Day2
        '
        Me.Day2.AutoSize = True
        Me.Day2.Enabled = False
        Me.Day2.Location = New System.Drawing.Point(122, 74)
        Me.Day2.Name = "Day2"
        Me.Day2.Size = New System.Drawing.Size(32, 17)
        Me.Day2.TabIndex = 67
        Me.Day2.Text = "2"
        Me.Day2.UseVisualStyleBackColor = True
        '
        'Day18
        '
        Me.Day18.AutoSize = True
        Me.Day18.Enabled = False
        Me.Day18.Location = New System.Drawing.Point(314, 97)
        Me.Day18.Name = "Day18"
        Me.Day18.Size = New System.Drawing.Size(38, 17)
        Me.Day18.TabIndex = 79
        Me.Day18.Text = "18"
        Me.Day18.UseVisualStyleBackColor = True
        '
        'Day7
        '
        Me.Day7.AutoSize = True
        Me.Day7.Enabled = False
        Me.Day7.Location = New System.Drawing.Point(314, 73)
        Me.Day7.Name = "Day7"
        Me.Day7.Size = New System.Drawing.Size(32, 17)
        Me.Day7.TabIndex = 68
        Me.Day7.Text = "7"
        Me.Day7.UseVisualStyleBackColor = True
        '
        'Day13
        '
        Me.Day13.AutoSize = True
        Me.Day13.Enabled = False
        Me.Day13.Location = New System.Drawing.Point(122, 97)
        Me.Day13.Name = "Day13"
        Me.Day13.Size = New System.Drawing.Size(38, 17)
        Me.Day13.TabIndex = 78
        Me.Day13.Text = "13"
        Me.Day13.UseVisualStyleBackColor = True
        '
        'Day9
        '
        Me.Day9.AutoSize = True
        Me.Day9.Enabled = False
        Me.Day9.Location = New System.Drawing.Point(390, 74)
        Me.Day9.Name = "Day9"
        Me.Day9.Size = New System.Drawing.Size(32, 17)
        Me.Day9.TabIndex = 69
        Me.Day9.Text = "9"
        Me.Day9.UseVisualStyleBackColor = True
        '
        'Day5
        '
        Me.Day5.AutoSize = True
        Me.Day5.Enabled = False
        Me.Day5.Location = New System.Drawing.Point(238, 74)
        Me.Day5.Name = "Day5"
        Me.Day5.Size = New System.Drawing.Size(32, 17)
        Me.Day5.TabIndex = 77
        Me.Day5.Text = "5"
        Me.Day5.UseVisualStyleBackColor = True
        '
        'Day11
        '
        Me.Day11.AutoSize = True
        Me.Day11.Enabled = False
        Me.Day11.Location = New System.Drawing.Point(472, 73)
        Me.Day11.Name = "Day11"
        Me.Day11.Size = New System.Drawing.Size(38, 17)
        Me.Day11.TabIndex = 70
        Me.Day11.Text = "11"
        Me.Day11.UseVisualStyleBackColor = True
        '
        'Day6
        '
        Me.Day6.AutoSize = True
        Me.Day6.Enabled = False
        Me.Day6.Location = New System.Drawing.Point(276, 73)
        Me.Day6.Name = "Day6"
        Me.Day6.Size = New System.Drawing.Size(32, 17)
        Me.Day6.TabIndex = 71
        Me.Day6.Text = "6"
        Me.Day6.UseVisualStyleBackColor = True
        '
        'Day4
        '
        Me.Day4.AutoSize = True
        Me.Day4.Enabled = False
        Me.Day4.Location = New System.Drawing.Point(198, 73)
        Me.Day4.Name = "Day4"
        Me.Day4.Size = New System.Drawing.Size(32, 17)
        Me.Day4.TabIndex = 75
        Me.Day4.Text = "4"
        Me.Day4.UseVisualStyleBackColor = True
        '
        'Day8
        '
        Me.Day8.AutoSize = True
        Me.Day8.Enabled = False
        Me.Day8.Location = New System.Drawing.Point(352, 74)
        Me.Day8.Name = "Day8"
        Me.Day8.Size = New System.Drawing.Size(32, 17)
        Me.Day8.TabIndex = 72
        Me.Day8.Text = "8"
        Me.Day8.UseVisualStyleBackColor = True
        '
        'Day3
        '
        Me.Day3.AutoSize = True
        Me.Day3.Enabled = False
        Me.Day3.Location = New System.Drawing.Point(160, 74)
        Me.Day3.Name = "Day3"
        Me.Day3.Size = New System.Drawing.Size(32, 17)
        Me.Day3.TabIndex = 74
        Me.Day3.Text = "3"
        Me.Day3.UseVisualStyleBackColor = True
        '
        'Day10
        '
        Me.Day10.AutoSize = True
        Me.Day10.Enabled = False
        Me.Day10.Location = New System.Drawing.Point(428, 74)
        Me.Day10.Name = "Day10"
        Me.Day10.Size = New System.Drawing.Size(38, 17)
        Me.Day10.TabIndex = 73
        Me.Day10.Text = "10"
        Me.Day10.UseVisualStyleBackColor = True
        '
        'txt_Triggers_OneTime_Recur_Days_Value
        '
        Me.txt_Triggers_OneTime_Recur_Days_Value.Location = New System.Drawing.Point(104, 14)
        Me.txt_Triggers_OneTime_Recur_Days_Value.Name = "txt_Triggers_OneTime_Recur_Days_Value"
        Me.txt_Triggers_OneTime_Recur_Days_Value.Size = New System.Drawing.Size(34, 20)
        Me.txt_Triggers_OneTime_Recur_Days_Value.TabIndex = 2
        Me.txt_Triggers_OneTime_Recur_Days_Value.Text = "1"
        '
        'lbl_Triggers_OneTime_Recur_2
        '
        Me.lbl_Triggers_OneTime_Recur_2.AutoSize = True
        Me.lbl_Triggers_OneTime_Recur_2.Location = New System.Drawing.Point(144, 17)
        Me.lbl_Triggers_OneTime_Recur_2.Name = "lbl_Triggers_OneTime_Recur_2"
        Me.lbl_Triggers_OneTime_Recur_2.Size = New System.Drawing.Size(31, 13)
        Me.lbl_Triggers_OneTime_Recur_2.TabIndex = 3
        Me.lbl_Triggers_OneTime_Recur_2.Text = "Days"
        '
        'lbl_Triggers_OneTime_Recur_1
        '
        Me.lbl_Triggers_OneTime_Recur_1.AutoSize = True
        Me.lbl_Triggers_OneTime_Recur_1.Location = New System.Drawing.Point(24, 17)
        Me.lbl_Triggers_OneTime_Recur_1.Name = "lbl_Triggers_OneTime_Recur_1"
        Me.lbl_Triggers_OneTime_Recur_1.Size = New System.Drawing.Size(74, 13)
        Me.lbl_Triggers_OneTime_Recur_1.TabIndex = 1
        Me.lbl_Triggers_OneTime_Recur_1.Text = "Recur every : "
        '
        'Grp_Triggers_WeekDays
        '
        Me.Grp_Triggers_WeekDays.Controls.Add(Me.RdoWeeklyEverySaturday)
        Me.Grp_Triggers_WeekDays.Controls.Add(Me.RdoWeeklyEveryFriday)
        Me.Grp_Triggers_WeekDays.Controls.Add(Me.RdoWeeklyEverySunday)
        Me.Grp_Triggers_WeekDays.Controls.Add(Me.RdoWeeklyEveryThursday)
        Me.Grp_Triggers_WeekDays.Controls.Add(Me.RdoWeeklyEveryMonday)
        Me.Grp_Triggers_WeekDays.Controls.Add(Me.RdoWeeklyEveryWednesday)
        Me.Grp_Triggers_WeekDays.Controls.Add(Me.RdoWeeklyEveryTuesday)
        Me.Grp_Triggers_WeekDays.Location = New System.Drawing.Point(6, 40)
        Me.Grp_Triggers_WeekDays.Name = "Grp_Triggers_WeekDays"
        Me.Grp_Triggers_WeekDays.Size = New System.Drawing.Size(438, 84)
        Me.Grp_Triggers_WeekDays.TabIndex = 25
        Me.Grp_Triggers_WeekDays.TabStop = False
        '
        'RdoWeeklyEverySaturday
        '
        Me.RdoWeeklyEverySaturday.AutoSize = True
        Me.RdoWeeklyEverySaturday.Location = New System.Drawing.Point(215, 54)
        Me.RdoWeeklyEverySaturday.Name = "RdoWeeklyEverySaturday"
        Me.RdoWeeklyEverySaturday.Size = New System.Drawing.Size(68, 17)
        Me.RdoWeeklyEverySaturday.TabIndex = 20
        Me.RdoWeeklyEverySaturday.Text = "Saturday"
        Me.RdoWeeklyEverySaturday.UseVisualStyleBackColor = True
        '
        'RdoWeeklyEveryFriday
        '
        Me.RdoWeeklyEveryFriday.AutoSize = True
        Me.RdoWeeklyEveryFriday.Location = New System.Drawing.Point(118, 54)
        Me.RdoWeeklyEveryFriday.Name = "RdoWeeklyEveryFriday"
        Me.RdoWeeklyEveryFriday.Size = New System.Drawing.Size(54, 17)
        Me.RdoWeeklyEveryFriday.TabIndex = 24
        Me.RdoWeeklyEveryFriday.Text = "Friday"
        Me.RdoWeeklyEveryFriday.UseVisualStyleBackColor = True
        '
        'RdoWeeklyEverySunday
        '
        Me.RdoWeeklyEverySunday.AutoSize = True
        Me.RdoWeeklyEverySunday.Location = New System.Drawing.Point(21, 19)
        Me.RdoWeeklyEverySunday.Name = "RdoWeeklyEverySunday"
        Me.RdoWeeklyEverySunday.Size = New System.Drawing.Size(62, 17)
        Me.RdoWeeklyEverySunday.TabIndex = 19
        Me.RdoWeeklyEverySunday.Text = "Sunday"
        Me.RdoWeeklyEverySunday.UseVisualStyleBackColor = True
        '
        'RdoWeeklyEveryThursday
        '
        Me.RdoWeeklyEveryThursday.AutoSize = True
        Me.RdoWeeklyEveryThursday.Location = New System.Drawing.Point(21, 54)
        Me.RdoWeeklyEveryThursday.Name = "RdoWeeklyEveryThursday"
        Me.RdoWeeklyEveryThursday.Size = New System.Drawing.Size(70, 17)
        Me.RdoWeeklyEveryThursday.TabIndex = 23
        Me.RdoWeeklyEveryThursday.Text = "Thursday"
        Me.RdoWeeklyEveryThursday.UseVisualStyleBackColor = True
        '
        'RdoWeeklyEveryMonday
        '
        Me.RdoWeeklyEveryMonday.AutoSize = True
        Me.RdoWeeklyEveryMonday.Location = New System.Drawing.Point(118, 19)
        Me.RdoWeeklyEveryMonday.Name = "RdoWeeklyEveryMonday"
        Me.RdoWeeklyEveryMonday.Size = New System.Drawing.Size(64, 17)
        Me.RdoWeeklyEveryMonday.TabIndex = 22
        Me.RdoWeeklyEveryMonday.Text = "Monday"
        Me.RdoWeeklyEveryMonday.UseVisualStyleBackColor = True
        '
        'RdoWeeklyEveryWednesday
        '
        Me.RdoWeeklyEveryWednesday.AutoSize = True
        Me.RdoWeeklyEveryWednesday.Location = New System.Drawing.Point(329, 19)
        Me.RdoWeeklyEveryWednesday.Name = "RdoWeeklyEveryWednesday"
        Me.RdoWeeklyEveryWednesday.Size = New System.Drawing.Size(83, 17)
        Me.RdoWeeklyEveryWednesday.TabIndex = 20
        Me.RdoWeeklyEveryWednesday.Text = "Wednesday"
        Me.RdoWeeklyEveryWednesday.UseVisualStyleBackColor = True
        '
        'RdoWeeklyEveryTuesday
        '
        Me.RdoWeeklyEveryTuesday.AutoSize = True
        Me.RdoWeeklyEveryTuesday.Location = New System.Drawing.Point(215, 19)
        Me.RdoWeeklyEveryTuesday.Name = "RdoWeeklyEveryTuesday"
        Me.RdoWeeklyEveryTuesday.Size = New System.Drawing.Size(67, 17)
        Me.RdoWeeklyEveryTuesday.TabIndex = 21
        Me.RdoWeeklyEveryTuesday.Text = "Tuesday"
        Me.RdoWeeklyEveryTuesday.UseVisualStyleBackColor = True
        '
        'cbo_Triggers_Task_Type
        '
        Me.cbo_Triggers_Task_Type.FormattingEnabled = True
        Me.cbo_Triggers_Task_Type.Items.AddRange(New Object() {"On a Schedule"})
        Me.cbo_Triggers_Task_Type.Location = New System.Drawing.Point(150, 19)
        Me.cbo_Triggers_Task_Type.Name = "cbo_Triggers_Task_Type"
        Me.cbo_Triggers_Task_Type.Size = New System.Drawing.Size(301, 21)
        Me.cbo_Triggers_Task_Type.TabIndex = 1
        '
        'Lbl_Triggers_Task_type
        '
        Me.Lbl_Triggers_Task_type.AutoSize = True
        Me.Lbl_Triggers_Task_type.Location = New System.Drawing.Point(26, 23)
        Me.Lbl_Triggers_Task_type.Name = "Lbl_Triggers_Task_type"
        Me.Lbl_Triggers_Task_type.Size = New System.Drawing.Size(88, 13)
        Me.Lbl_Triggers_Task_type.TabIndex = 0
        Me.Lbl_Triggers_Task_type.Text = "Begin the Task : "
        '
        'Conditions
        '
        Me.Conditions.Controls.Add(Me.GroupBox1)
        Me.Conditions.Location = New System.Drawing.Point(4, 27)
        Me.Conditions.Name = "Conditions"
        Me.Conditions.Size = New System.Drawing.Size(684, 427)
        Me.Conditions.TabIndex = 3
        Me.Conditions.Text = "Conditions"
        Me.Conditions.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel6)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(684, 427)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'TableLayoutPanel6
        '
        Me.TableLayoutPanel6.ColumnCount = 1
        Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Controls.Add(Me.Grp_Conditions_Idle_Settings, 0, 0)
        Me.TableLayoutPanel6.Controls.Add(Me.Grp_Conditions_Power_Settings, 0, 1)
        Me.TableLayoutPanel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel6.Location = New System.Drawing.Point(3, 16)
        Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
        Me.TableLayoutPanel6.RowCount = 3
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 151.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 151.0!))
        Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel6.Size = New System.Drawing.Size(678, 408)
        Me.TableLayoutPanel6.TabIndex = 0
        '
        'Grp_Conditions_Idle_Settings
        '
        Me.Grp_Conditions_Idle_Settings.Controls.Add(Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state)
        Me.Grp_Conditions_Idle_Settings.Controls.Add(Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer)
        Me.Grp_Conditions_Idle_Settings.Controls.Add(Me.Cbo_Conditions_Idle_Settings_wait_idle_time)
        Me.Grp_Conditions_Idle_Settings.Controls.Add(Me.Cbo_Conditions_Idle_Settings_Start_the_task_Time)
        Me.Grp_Conditions_Idle_Settings.Controls.Add(Me.Label6)
        Me.Grp_Conditions_Idle_Settings.Controls.Add(Me.Chk_Conditions_Idle_Settings_Start_the_task)
        Me.Grp_Conditions_Idle_Settings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grp_Conditions_Idle_Settings.Location = New System.Drawing.Point(3, 3)
        Me.Grp_Conditions_Idle_Settings.Name = "Grp_Conditions_Idle_Settings"
        Me.Grp_Conditions_Idle_Settings.Size = New System.Drawing.Size(672, 145)
        Me.Grp_Conditions_Idle_Settings.TabIndex = 0
        Me.Grp_Conditions_Idle_Settings.TabStop = False
        Me.Grp_Conditions_Idle_Settings.Text = "Idle Settings"
        '
        'Chk_Conditions_Idle_Settings_restart_if_the_idle_state
        '
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state.AutoSize = True
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Location = New System.Drawing.Point(74, 106)
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Name = "Chk_Conditions_Idle_Settings_restart_if_the_idle_state"
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Size = New System.Drawing.Size(173, 17)
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state.TabIndex = 5
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Text = "Restart if the idle state resumes"
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state.UseVisualStyleBackColor = True
        Me.Chk_Conditions_Idle_Settings_restart_if_the_idle_state.Visible = False
        '
        'Chk_Conditions_Idle_Settings_Stop_if_the_computer
        '
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer.AutoSize = True
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer.Location = New System.Drawing.Point(40, 83)
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer.Name = "Chk_Conditions_Idle_Settings_Stop_if_the_computer"
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer.Size = New System.Drawing.Size(207, 17)
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer.TabIndex = 4
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer.Text = "Stop if the computer ceases to be idle "
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer.UseVisualStyleBackColor = True
        Me.Chk_Conditions_Idle_Settings_Stop_if_the_computer.Visible = False
        '
        'Cbo_Conditions_Idle_Settings_wait_idle_time
        '
        Me.Cbo_Conditions_Idle_Settings_wait_idle_time.FormattingEnabled = True
        Me.Cbo_Conditions_Idle_Settings_wait_idle_time.Location = New System.Drawing.Point(259, 56)
        Me.Cbo_Conditions_Idle_Settings_wait_idle_time.Name = "Cbo_Conditions_Idle_Settings_wait_idle_time"
        Me.Cbo_Conditions_Idle_Settings_wait_idle_time.Size = New System.Drawing.Size(121, 21)
        Me.Cbo_Conditions_Idle_Settings_wait_idle_time.TabIndex = 3
        '
        'Cbo_Conditions_Idle_Settings_Start_the_task_Time
        '
        Me.Cbo_Conditions_Idle_Settings_Start_the_task_Time.FormattingEnabled = True
        Me.Cbo_Conditions_Idle_Settings_Start_the_task_Time.Location = New System.Drawing.Point(259, 29)
        Me.Cbo_Conditions_Idle_Settings_Start_the_task_Time.Name = "Cbo_Conditions_Idle_Settings_Start_the_task_Time"
        Me.Cbo_Conditions_Idle_Settings_Start_the_task_Time.Size = New System.Drawing.Size(121, 21)
        Me.Cbo_Conditions_Idle_Settings_Start_the_task_Time.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(71, 59)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(87, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Wait for idle for : "
        '
        'Chk_Conditions_Idle_Settings_Start_the_task
        '
        Me.Chk_Conditions_Idle_Settings_Start_the_task.AutoSize = True
        Me.Chk_Conditions_Idle_Settings_Start_the_task.Location = New System.Drawing.Point(16, 31)
        Me.Chk_Conditions_Idle_Settings_Start_the_task.Name = "Chk_Conditions_Idle_Settings_Start_the_task"
        Me.Chk_Conditions_Idle_Settings_Start_the_task.Size = New System.Drawing.Size(237, 17)
        Me.Chk_Conditions_Idle_Settings_Start_the_task.TabIndex = 0
        Me.Chk_Conditions_Idle_Settings_Start_the_task.Text = "Start the task only if the computer is idle for : "
        Me.Chk_Conditions_Idle_Settings_Start_the_task.UseVisualStyleBackColor = True
        '
        'Grp_Conditions_Power_Settings
        '
        Me.Grp_Conditions_Power_Settings.Controls.Add(Me.Label4)
        Me.Grp_Conditions_Power_Settings.Controls.Add(Me.Cbo_Conditions_System_Mode)
        Me.Grp_Conditions_Power_Settings.Controls.Add(Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task)
        Me.Grp_Conditions_Power_Settings.Controls.Add(Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power)
        Me.Grp_Conditions_Power_Settings.Controls.Add(Me.Chk_Conditions_Power_Settings_start_the_task)
        Me.Grp_Conditions_Power_Settings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grp_Conditions_Power_Settings.Location = New System.Drawing.Point(3, 154)
        Me.Grp_Conditions_Power_Settings.Name = "Grp_Conditions_Power_Settings"
        Me.Grp_Conditions_Power_Settings.Size = New System.Drawing.Size(672, 145)
        Me.Grp_Conditions_Power_Settings.TabIndex = 1
        Me.Grp_Conditions_Power_Settings.TabStop = False
        Me.Grp_Conditions_Power_Settings.Text = "Power Settings"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(55, 115)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "After performing the task :"
        '
        'Cbo_Conditions_System_Mode
        '
        Me.Cbo_Conditions_System_Mode.FormattingEnabled = True
        Me.Cbo_Conditions_System_Mode.Location = New System.Drawing.Point(201, 112)
        Me.Cbo_Conditions_System_Mode.Name = "Cbo_Conditions_System_Mode"
        Me.Cbo_Conditions_System_Mode.Size = New System.Drawing.Size(121, 21)
        Me.Cbo_Conditions_System_Mode.TabIndex = 7
        '
        'Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task
        '
        Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.AutoSize = True
        Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Location = New System.Drawing.Point(16, 86)
        Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Name = "Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task"
        Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Size = New System.Drawing.Size(192, 17)
        Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.TabIndex = 5
        Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.Text = "Wake the computer to run this task"
        Me.Chk_Conditions_Power_Settings_wake_the_computer_to_run_this_task.UseVisualStyleBackColor = True
        '
        'Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power
        '
        Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.AutoSize = True
        Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Location = New System.Drawing.Point(58, 54)
        Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Name = "Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power"
        Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Size = New System.Drawing.Size(244, 17)
        Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.TabIndex = 4
        Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.Text = "Stop if the computer switches to battery power"
        Me.Chk_Conditions_Power_Settings_stop_if_the_computer_in_battery_power.UseVisualStyleBackColor = True
        '
        'Chk_Conditions_Power_Settings_start_the_task
        '
        Me.Chk_Conditions_Power_Settings_start_the_task.AutoSize = True
        Me.Chk_Conditions_Power_Settings_start_the_task.Location = New System.Drawing.Point(16, 31)
        Me.Chk_Conditions_Power_Settings_start_the_task.Name = "Chk_Conditions_Power_Settings_start_the_task"
        Me.Chk_Conditions_Power_Settings_start_the_task.Size = New System.Drawing.Size(258, 17)
        Me.Chk_Conditions_Power_Settings_start_the_task.TabIndex = 0
        Me.Chk_Conditions_Power_Settings_start_the_task.Text = "Start the task only if the computer is on AC power"
        Me.Chk_Conditions_Power_Settings_start_the_task.UseVisualStyleBackColor = True
        '
        'Settings
        '
        Me.Settings.AccessibleName = "Settings"
        Me.Settings.BackColor = System.Drawing.SystemColors.Control
        Me.Settings.Controls.Add(Me.GrpBoxAnalysisClassifyConditionRngedummy)
        Me.Settings.Location = New System.Drawing.Point(4, 27)
        Me.Settings.Name = "Settings"
        Me.Settings.Padding = New System.Windows.Forms.Padding(3)
        Me.Settings.Size = New System.Drawing.Size(684, 427)
        Me.Settings.TabIndex = 1
        Me.Settings.Text = "Settings"
        '
        'GrpBoxAnalysisClassifyConditionRngedummy
        '
        Me.GrpBoxAnalysisClassifyConditionRngedummy.BackColor = System.Drawing.Color.White
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.cbo_Settings_running_instance_type)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.Label10)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.cbo_Settings_Delete_task_not_Scheduled_value)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.chk_Settings_Delete_task_not_Scheduled)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.chk_Settings_force_it_to_stop)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.cbo_Settings_Stop_the_task_if_it_runs_longerthan_value)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.chk_Settings_Stop_the_task_if_it_runs_longerthan)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.Label8)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.txt_Conditions_restart_count_value)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.cbo_Settings_If_the_task_fails_restart_Time)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.Label7)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.chk_Settings_If_the_task_fails_restart)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.Chk_Settings_Run_task_as_soon_as_possible)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Controls.Add(Me.chk_Settings_Allow_task_to_be_run_on_demand)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Location = New System.Drawing.Point(3, 3)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Name = "GrpBoxAnalysisClassifyConditionRngedummy"
        Me.GrpBoxAnalysisClassifyConditionRngedummy.Size = New System.Drawing.Size(678, 421)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.TabIndex = 0
        Me.GrpBoxAnalysisClassifyConditionRngedummy.TabStop = False
        '
        'cbo_Settings_running_instance_type
        '
        Me.cbo_Settings_running_instance_type.FormattingEnabled = True
        Me.cbo_Settings_running_instance_type.Location = New System.Drawing.Point(87, 291)
        Me.cbo_Settings_running_instance_type.Name = "cbo_Settings_running_instance_type"
        Me.cbo_Settings_running_instance_type.Size = New System.Drawing.Size(287, 21)
        Me.cbo_Settings_running_instance_type.TabIndex = 19
        Me.cbo_Settings_running_instance_type.Visible = False
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(15, 266)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(291, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "If the task is already running,then the following rule Applies : "
        Me.Label10.Visible = False
        '
        'cbo_Settings_Delete_task_not_Scheduled_value
        '
        Me.cbo_Settings_Delete_task_not_Scheduled_value.FormattingEnabled = True
        Me.cbo_Settings_Delete_task_not_Scheduled_value.Location = New System.Drawing.Point(308, 220)
        Me.cbo_Settings_Delete_task_not_Scheduled_value.Name = "cbo_Settings_Delete_task_not_Scheduled_value"
        Me.cbo_Settings_Delete_task_not_Scheduled_value.Size = New System.Drawing.Size(121, 21)
        Me.cbo_Settings_Delete_task_not_Scheduled_value.TabIndex = 17
        Me.cbo_Settings_Delete_task_not_Scheduled_value.Visible = False
        '
        'chk_Settings_Delete_task_not_Scheduled
        '
        Me.chk_Settings_Delete_task_not_Scheduled.AutoSize = True
        Me.chk_Settings_Delete_task_not_Scheduled.Location = New System.Drawing.Point(18, 222)
        Me.chk_Settings_Delete_task_not_Scheduled.Name = "chk_Settings_Delete_task_not_Scheduled"
        Me.chk_Settings_Delete_task_not_Scheduled.Size = New System.Drawing.Size(284, 17)
        Me.chk_Settings_Delete_task_not_Scheduled.TabIndex = 16
        Me.chk_Settings_Delete_task_not_Scheduled.Text = "if the task is not scheduled to run again,delete it after : "
        Me.chk_Settings_Delete_task_not_Scheduled.UseVisualStyleBackColor = True
        Me.chk_Settings_Delete_task_not_Scheduled.Visible = False
        '
        'chk_Settings_force_it_to_stop
        '
        Me.chk_Settings_force_it_to_stop.AutoSize = True
        Me.chk_Settings_force_it_to_stop.Location = New System.Drawing.Point(18, 190)
        Me.chk_Settings_force_it_to_stop.Name = "chk_Settings_force_it_to_stop"
        Me.chk_Settings_force_it_to_stop.Size = New System.Drawing.Size(325, 17)
        Me.chk_Settings_force_it_to_stop.TabIndex = 15
        Me.chk_Settings_force_it_to_stop.Text = "If the running task does not end when requested,force it to stop"
        Me.chk_Settings_force_it_to_stop.UseVisualStyleBackColor = True
        '
        'cbo_Settings_Stop_the_task_if_it_runs_longerthan_value
        '
        Me.cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.FormattingEnabled = True
        Me.cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.Location = New System.Drawing.Point(220, 151)
        Me.cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.Name = "cbo_Settings_Stop_the_task_if_it_runs_longerthan_value"
        Me.cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.Size = New System.Drawing.Size(121, 21)
        Me.cbo_Settings_Stop_the_task_if_it_runs_longerthan_value.TabIndex = 14
        '
        'chk_Settings_Stop_the_task_if_it_runs_longerthan
        '
        Me.chk_Settings_Stop_the_task_if_it_runs_longerthan.AutoSize = True
        Me.chk_Settings_Stop_the_task_if_it_runs_longerthan.Location = New System.Drawing.Point(18, 153)
        Me.chk_Settings_Stop_the_task_if_it_runs_longerthan.Name = "chk_Settings_Stop_the_task_if_it_runs_longerthan"
        Me.chk_Settings_Stop_the_task_if_it_runs_longerthan.Size = New System.Drawing.Size(190, 17)
        Me.chk_Settings_Stop_the_task_if_it_runs_longerthan.TabIndex = 13
        Me.chk_Settings_Stop_the_task_if_it_runs_longerthan.Text = "Stop the task if it runs longer than :"
        Me.chk_Settings_Stop_the_task_if_it_runs_longerthan.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(279, 120)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(31, 13)
        Me.Label8.TabIndex = 12
        Me.Label8.Text = "times"
        '
        'txt_Conditions_restart_count_value
        '
        Me.txt_Conditions_restart_count_value.Location = New System.Drawing.Point(220, 117)
        Me.txt_Conditions_restart_count_value.Name = "txt_Conditions_restart_count_value"
        Me.txt_Conditions_restart_count_value.Size = New System.Drawing.Size(41, 20)
        Me.txt_Conditions_restart_count_value.TabIndex = 11
        Me.txt_Conditions_restart_count_value.Text = "3"
        '
        'cbo_Settings_If_the_task_fails_restart_Time
        '
        Me.cbo_Settings_If_the_task_fails_restart_Time.FormattingEnabled = True
        Me.cbo_Settings_If_the_task_fails_restart_Time.Location = New System.Drawing.Point(220, 90)
        Me.cbo_Settings_If_the_task_fails_restart_Time.Name = "cbo_Settings_If_the_task_fails_restart_Time"
        Me.cbo_Settings_If_the_task_fails_restart_Time.Size = New System.Drawing.Size(121, 21)
        Me.cbo_Settings_If_the_task_fails_restart_Time.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(73, 120)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 13)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "Attempt to restart up to :"
        '
        'chk_Settings_If_the_task_fails_restart
        '
        Me.chk_Settings_If_the_task_fails_restart.AutoSize = True
        Me.chk_Settings_If_the_task_fails_restart.Location = New System.Drawing.Point(18, 92)
        Me.chk_Settings_If_the_task_fails_restart.Name = "chk_Settings_If_the_task_fails_restart"
        Me.chk_Settings_If_the_task_fails_restart.Size = New System.Drawing.Size(164, 17)
        Me.chk_Settings_If_the_task_fails_restart.TabIndex = 8
        Me.chk_Settings_If_the_task_fails_restart.Text = "If the task fails,restart every : "
        Me.chk_Settings_If_the_task_fails_restart.UseVisualStyleBackColor = True
        '
        'Chk_Settings_Run_task_as_soon_as_possible
        '
        Me.Chk_Settings_Run_task_as_soon_as_possible.AutoSize = True
        Me.Chk_Settings_Run_task_as_soon_as_possible.Location = New System.Drawing.Point(18, 55)
        Me.Chk_Settings_Run_task_as_soon_as_possible.Name = "Chk_Settings_Run_task_as_soon_as_possible"
        Me.Chk_Settings_Run_task_as_soon_as_possible.Size = New System.Drawing.Size(319, 17)
        Me.Chk_Settings_Run_task_as_soon_as_possible.TabIndex = 7
        Me.Chk_Settings_Run_task_as_soon_as_possible.Text = "Run task as soon as possible after a scheduled start is missied"
        Me.Chk_Settings_Run_task_as_soon_as_possible.UseVisualStyleBackColor = True
        '
        'chk_Settings_Allow_task_to_be_run_on_demand
        '
        Me.chk_Settings_Allow_task_to_be_run_on_demand.AutoSize = True
        Me.chk_Settings_Allow_task_to_be_run_on_demand.Location = New System.Drawing.Point(18, 19)
        Me.chk_Settings_Allow_task_to_be_run_on_demand.Name = "chk_Settings_Allow_task_to_be_run_on_demand"
        Me.chk_Settings_Allow_task_to_be_run_on_demand.Size = New System.Drawing.Size(175, 17)
        Me.chk_Settings_Allow_task_to_be_run_on_demand.TabIndex = 6
        Me.chk_Settings_Allow_task_to_be_run_on_demand.Text = "Allow task to be run on demand"
        Me.chk_Settings_Allow_task_to_be_run_on_demand.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 113.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Btn_Update, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Btn_Cancel, 2, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 467)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(692, 34)
        Me.TableLayoutPanel3.TabIndex = 6
        '
        'Btn_Update
        '
        Me.Btn_Update.Location = New System.Drawing.Point(482, 3)
        Me.Btn_Update.Name = "Btn_Update"
        Me.Btn_Update.Size = New System.Drawing.Size(94, 28)
        Me.Btn_Update.TabIndex = 0
        Me.Btn_Update.Text = "Update Task"
        Me.Btn_Update.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(582, 3)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(87, 28)
        Me.Btn_Cancel.TabIndex = 2
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label11.AutoSize = True
        Me.Label11.ForeColor = System.Drawing.Color.Blue
        Me.Label11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label11.Location = New System.Drawing.Point(14, 11)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(47, 13)
        Me.Label11.TabIndex = 45
        Me.Label11.Text = "STEP 1:"
        '
        'Label12
        '
        Me.Label12.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label12.AutoSize = True
        Me.Label12.ForeColor = System.Drawing.Color.Blue
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(14, 88)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(47, 13)
        Me.Label12.TabIndex = 46
        Me.Label12.Text = "STEP 2:"
        '
        'Frm_TC_Modify_Schedule_Task
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(698, 504)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_TC_Modify_Schedule_Task"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Modify Schedule Task"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.General.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Triggers.ResumeLayout(False)
        Me.GrpBoxGroupOn.ResumeLayout(False)
        Me.GrpBoxGroupOn.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Grp_Triggers_Advance_Settings.ResumeLayout(False)
        Me.Grp_Triggers_Advance_Settings.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.Grp_Triggers_Weekly.ResumeLayout(False)
        Me.Grp_Triggers_Weekly.PerformLayout()
        Me.Grp_Triggers_Monthly.ResumeLayout(False)
        Me.Grp_Triggers_Monthly.PerformLayout()
        Me.Grp_Triggers_WeekDays.ResumeLayout(False)
        Me.Grp_Triggers_WeekDays.PerformLayout()
        Me.Conditions.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel6.ResumeLayout(False)
        Me.Grp_Conditions_Idle_Settings.ResumeLayout(False)
        Me.Grp_Conditions_Idle_Settings.PerformLayout()
        Me.Grp_Conditions_Power_Settings.ResumeLayout(False)
        Me.Grp_Conditions_Power_Settings.PerformLayout()
        Me.Settings.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.ResumeLayout(False)
        Me.GrpBoxAnalysisClassifyConditionRngedummy.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
