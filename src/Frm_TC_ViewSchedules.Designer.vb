<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TC_ViewSchedules
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TC_ViewSchedules))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Triggers = New System.Windows.Forms.TabPage()
        Me.DgvTrigger = New T_CAAT.MyDataGridView.MyDataGridView()
        Me.DGVDetails = New T_CAAT.MyDataGridView.MyDataGridView()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGVTasks = New T_CAAT.MyDataGridView.MyDataGridView()
        Me.Mnu_RibbonTab1 = New System.Windows.Forms.RibbonTab()
        Me.Mnu_TC_Scheduler = New System.Windows.Forms.RibbonPanel()
        Me.Mnu_TC_Btn_Create_Scheduler = New System.Windows.Forms.RibbonButton()
        Me.Mnu_TC_Btn_Modify_Scheduler = New System.Windows.Forms.RibbonButton()
        Me.Mnu_TC_Btn_Delete_Scheduler = New System.Windows.Forms.RibbonButton()
        Me.Mnu_TC_Tasks = New System.Windows.Forms.RibbonPanel()
        Me.Mnu_TC_Btn_View_Schedules = New System.Windows.Forms.RibbonButton()
        Me.Mnu_Btn_Run_Task = New System.Windows.Forms.RibbonButton()
        Me.Mnu_TC_Btn_Function_Details = New System.Windows.Forms.RibbonButton()
        Me.Mnu_TC_EnabledOrDisable = New System.Windows.Forms.RibbonButton()
        Me.Mnu_TC_Menu_Theme = New System.Windows.Forms.RibbonPanel()
        Me.Mnu_TC_btn_Themes = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty1 = New System.Windows.Forms.RibbonButton()
        Me.Btn_sty2 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty3 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty4 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty5 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty6 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty7 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty8 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty9 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty10 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty11 = New System.Windows.Forms.RibbonButton()
        Me.Btn_Sty12 = New System.Windows.Forms.RibbonButton()
        Me.Mnu_TC_Exit = New System.Windows.Forms.RibbonPanel()
        Me.Mnu_TC_Btn_Close = New System.Windows.Forms.RibbonButton()
        Me.Mnu_Scheduler = New System.Windows.Forms.RibbonPanel()
        Me.Mnu_Btn_Create_Scheduler = New System.Windows.Forms.RibbonButton()
        Me.Mnu_Btn_Modify_Scheduler = New System.Windows.Forms.RibbonButton()
        Me.Mnu_Btn_Delete_Scheduler = New System.Windows.Forms.RibbonButton()
        Me.Ribbon1 = New System.Windows.Forms.Ribbon()
        Me.Btn_Sty13 = New System.Windows.Forms.RibbonButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Triggers.SuspendLayout()
        CType(Me.DgvTrigger, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGVDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGVTasks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.DGVTasks, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 157)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1004, 388)
        Me.TableLayoutPanel1.TabIndex = 20
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Triggers)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        Me.TabControl1.DisplayStyleProvider.BorderColor = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorHot = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.BorderColorSelected = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.TabControl1.DisplayStyleProvider.CloserColor = System.Drawing.Color.DarkGray
        Me.TabControl1.DisplayStyleProvider.CloserColorActive = System.Drawing.Color.White
        Me.TabControl1.DisplayStyleProvider.FocusTrack = False
        Me.TabControl1.DisplayStyleProvider.HotTrack = True
        Me.TabControl1.DisplayStyleProvider.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabControl1.DisplayStyleProvider.Opacity = 1.0!
        Me.TabControl1.DisplayStyleProvider.Overlap = 16
        Me.TabControl1.DisplayStyleProvider.Padding = New System.Drawing.Point(7, 5)
        Me.TabControl1.DisplayStyleProvider.Radius = 16
        Me.TabControl1.DisplayStyleProvider.ShowTabCloser = False
        Me.TabControl1.DisplayStyleProvider.TextColor = System.Drawing.SystemColors.ControlText
        Me.TabControl1.DisplayStyleProvider.TextColorDisabled = System.Drawing.SystemColors.ControlDark
        Me.TabControl1.DisplayStyleProvider.TextColorSelected = System.Drawing.SystemColors.ControlText
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.HotTrack = True
        Me.TabControl1.Location = New System.Drawing.Point(3, 381)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(998, 4)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 5
        Me.TabControl1.Visible = False
        '
        'Triggers
        '
        Me.Triggers.BackColor = System.Drawing.SystemColors.Window
        Me.Triggers.Controls.Add(Me.DgvTrigger)
        Me.Triggers.Controls.Add(Me.DGVDetails)
        Me.Triggers.Location = New System.Drawing.Point(4, 27)
        Me.Triggers.Name = "Triggers"
        Me.Triggers.Size = New System.Drawing.Size(990, 0)
        Me.Triggers.TabIndex = 2
        Me.Triggers.Text = "Triggers"
        '
        'DgvTrigger
        '
        Me.DgvTrigger.AllowUserToAddRows = False
        Me.DgvTrigger.AllowUserToDeleteRows = False
        Me.DgvTrigger.BackgroundColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DgvTrigger.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DgvTrigger.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DgvTrigger.DefaultCellStyle = DataGridViewCellStyle2
        Me.DgvTrigger.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DgvTrigger.Location = New System.Drawing.Point(0, 0)
        Me.DgvTrigger.Name = "DgvTrigger"
        Me.DgvTrigger.ReadOnly = True
        Me.DgvTrigger.Size = New System.Drawing.Size(990, 0)
        Me.DgvTrigger.TabIndex = 0
        Me.DgvTrigger.VirtualMode = True
        '
        'DGVDetails
        '
        Me.DGVDetails.AllowUserToAddRows = False
        Me.DGVDetails.AllowUserToDeleteRows = False
        Me.DGVDetails.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVDetails.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGVDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVDetails.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column9, Me.Column10, Me.Column11})
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVDetails.DefaultCellStyle = DataGridViewCellStyle4
        Me.DGVDetails.Location = New System.Drawing.Point(587, 50)
        Me.DGVDetails.Name = "DGVDetails"
        Me.DGVDetails.ReadOnly = True
        Me.DGVDetails.Size = New System.Drawing.Size(18, 24)
        Me.DGVDetails.TabIndex = 0
        Me.DGVDetails.VirtualMode = True
        Me.DGVDetails.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "Function"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Column10
        '
        Me.Column10.HeaderText = "Status"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'Column11
        '
        Me.Column11.HeaderText = "Remarks"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'DGVTasks
        '
        Me.DGVTasks.AllowUserToAddRows = False
        Me.DGVTasks.AllowUserToDeleteRows = False
        Me.DGVTasks.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGVTasks.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVTasks.DefaultCellStyle = DataGridViewCellStyle6
        Me.DGVTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVTasks.Location = New System.Drawing.Point(3, 3)
        Me.DGVTasks.MultiSelect = False
        Me.DGVTasks.Name = "DGVTasks"
        Me.DGVTasks.ReadOnly = True
        Me.DGVTasks.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVTasks.Size = New System.Drawing.Size(998, 372)
        Me.DGVTasks.TabIndex = 0
        Me.DGVTasks.VirtualMode = True
        '
        'Mnu_RibbonTab1
        '
        Me.Mnu_RibbonTab1.Panels.Add(Me.Mnu_TC_Scheduler)
        Me.Mnu_RibbonTab1.Panels.Add(Me.Mnu_TC_Tasks)
        Me.Mnu_RibbonTab1.Panels.Add(Me.Mnu_TC_Menu_Theme)
        Me.Mnu_RibbonTab1.Panels.Add(Me.Mnu_TC_Exit)
        Me.Mnu_RibbonTab1.Text = "Scheduler"
        '
        'Mnu_TC_Scheduler
        '
        Me.Mnu_TC_Scheduler.ButtonMoreVisible = False
        Me.Mnu_TC_Scheduler.Items.Add(Me.Mnu_TC_Btn_Create_Scheduler)
        Me.Mnu_TC_Scheduler.Items.Add(Me.Mnu_TC_Btn_Modify_Scheduler)
        Me.Mnu_TC_Scheduler.Items.Add(Me.Mnu_TC_Btn_Delete_Scheduler)
        Me.Mnu_TC_Scheduler.Text = "Schedule Tasks"
        '
        'Mnu_TC_Btn_Create_Scheduler
        '
        Me.Mnu_TC_Btn_Create_Scheduler.SmallImage = CType(resources.GetObject("Mnu_TC_Btn_Create_Scheduler.SmallImage"), System.Drawing.Image)
        Me.Mnu_TC_Btn_Create_Scheduler.Text = "New"
        '
        'Mnu_TC_Btn_Modify_Scheduler
        '
        Me.Mnu_TC_Btn_Modify_Scheduler.SmallImage = CType(resources.GetObject("Mnu_TC_Btn_Modify_Scheduler.SmallImage"), System.Drawing.Image)
        Me.Mnu_TC_Btn_Modify_Scheduler.Text = "Modify"
        '
        'Mnu_TC_Btn_Delete_Scheduler
        '
        Me.Mnu_TC_Btn_Delete_Scheduler.SmallImage = CType(resources.GetObject("Mnu_TC_Btn_Delete_Scheduler.SmallImage"), System.Drawing.Image)
        Me.Mnu_TC_Btn_Delete_Scheduler.Text = "Delete"
        '
        'Mnu_TC_Tasks
        '
        Me.Mnu_TC_Tasks.ButtonMoreVisible = False
        Me.Mnu_TC_Tasks.Items.Add(Me.Mnu_TC_Btn_View_Schedules)
        Me.Mnu_TC_Tasks.Items.Add(Me.Mnu_Btn_Run_Task)
        Me.Mnu_TC_Tasks.Items.Add(Me.Mnu_TC_Btn_Function_Details)
        Me.Mnu_TC_Tasks.Items.Add(Me.Mnu_TC_EnabledOrDisable)
        Me.Mnu_TC_Tasks.Text = "Tasks"
        '
        'Mnu_TC_Btn_View_Schedules
        '
        Me.Mnu_TC_Btn_View_Schedules.SmallImage = CType(resources.GetObject("Mnu_TC_Btn_View_Schedules.SmallImage"), System.Drawing.Image)
        Me.Mnu_TC_Btn_View_Schedules.Text = "Refresh"
        '
        'Mnu_Btn_Run_Task
        '
        Me.Mnu_Btn_Run_Task.SmallImage = CType(resources.GetObject("Mnu_Btn_Run_Task.SmallImage"), System.Drawing.Image)
        Me.Mnu_Btn_Run_Task.Text = "Run"
        '
        'Mnu_TC_Btn_Function_Details
        '
        Me.Mnu_TC_Btn_Function_Details.SmallImage = CType(resources.GetObject("Mnu_TC_Btn_Function_Details.SmallImage"), System.Drawing.Image)
        Me.Mnu_TC_Btn_Function_Details.Text = "View"
        Me.Mnu_TC_Btn_Function_Details.Visible = False
        '
        'Mnu_TC_EnabledOrDisable
        '
        Me.Mnu_TC_EnabledOrDisable.SmallImage = CType(resources.GetObject("Mnu_TC_EnabledOrDisable.SmallImage"), System.Drawing.Image)
        Me.Mnu_TC_EnabledOrDisable.Text = "Enable/Disable"
        '
        'Mnu_TC_Menu_Theme
        '
        Me.Mnu_TC_Menu_Theme.ButtonMoreVisible = False
        Me.Mnu_TC_Menu_Theme.Items.Add(Me.Mnu_TC_btn_Themes)
        Me.Mnu_TC_Menu_Theme.Text = "Menu Theme"
        '
        'Mnu_TC_btn_Themes
        '
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty1)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_sty2)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty3)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty4)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty5)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty6)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty7)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty8)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty9)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty10)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty11)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty12)
        Me.Mnu_TC_btn_Themes.DropDownItems.Add(Me.Btn_Sty13)
        Me.Mnu_TC_btn_Themes.SmallImage = CType(resources.GetObject("Mnu_TC_btn_Themes.SmallImage"), System.Drawing.Image)
        Me.Mnu_TC_btn_Themes.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.Mnu_TC_btn_Themes.Text = "Themes"
        '
        'Btn_Sty1
        '
        Me.Btn_Sty1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty1.Image = CType(resources.GetObject("Btn_Sty1.Image"), System.Drawing.Image)
        Me.Btn_Sty1.SmallImage = CType(resources.GetObject("Btn_Sty1.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty1.Text = "Black"
        '
        'Btn_sty2
        '
        Me.Btn_sty2.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_sty2.Image = CType(resources.GetObject("Btn_sty2.Image"), System.Drawing.Image)
        Me.Btn_sty2.SmallImage = CType(resources.GetObject("Btn_sty2.SmallImage"), System.Drawing.Image)
        Me.Btn_sty2.Text = "Blue"
        '
        'Btn_Sty3
        '
        Me.Btn_Sty3.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty3.Image = CType(resources.GetObject("Btn_Sty3.Image"), System.Drawing.Image)
        Me.Btn_Sty3.SmallImage = CType(resources.GetObject("Btn_Sty3.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty3.Text = "Blue with gray"
        '
        'Btn_Sty4
        '
        Me.Btn_Sty4.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty4.Image = CType(resources.GetObject("Btn_Sty4.Image"), System.Drawing.Image)
        Me.Btn_Sty4.SmallImage = CType(resources.GetObject("Btn_Sty4.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty4.Text = "Green"
        '
        'Btn_Sty5
        '
        Me.Btn_Sty5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty5.Image = CType(resources.GetObject("Btn_Sty5.Image"), System.Drawing.Image)
        Me.Btn_Sty5.SmallImage = CType(resources.GetObject("Btn_Sty5.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty5.Text = "Green with Gray"
        '
        'Btn_Sty6
        '
        Me.Btn_Sty6.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty6.Image = CType(resources.GetObject("Btn_Sty6.Image"), System.Drawing.Image)
        Me.Btn_Sty6.SmallImage = CType(resources.GetObject("Btn_Sty6.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty6.Text = "Light Orange"
        '
        'Btn_Sty7
        '
        Me.Btn_Sty7.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty7.Image = CType(resources.GetObject("Btn_Sty7.Image"), System.Drawing.Image)
        Me.Btn_Sty7.SmallImage = CType(resources.GetObject("Btn_Sty7.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty7.Text = "Light Orange with Gray"
        '
        'Btn_Sty8
        '
        Me.Btn_Sty8.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty8.Image = CType(resources.GetObject("Btn_Sty8.Image"), System.Drawing.Image)
        Me.Btn_Sty8.SmallImage = CType(resources.GetObject("Btn_Sty8.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty8.Text = "Orange"
        '
        'Btn_Sty9
        '
        Me.Btn_Sty9.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty9.Image = CType(resources.GetObject("Btn_Sty9.Image"), System.Drawing.Image)
        Me.Btn_Sty9.SmallImage = CType(resources.GetObject("Btn_Sty9.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty9.Text = "Orange with Gray"
        '
        'Btn_Sty10
        '
        Me.Btn_Sty10.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty10.Image = CType(resources.GetObject("Btn_Sty10.Image"), System.Drawing.Image)
        Me.Btn_Sty10.SmallImage = CType(resources.GetObject("Btn_Sty10.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty10.Text = "Purple"
        '
        'Btn_Sty11
        '
        Me.Btn_Sty11.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty11.Image = CType(resources.GetObject("Btn_Sty11.Image"), System.Drawing.Image)
        Me.Btn_Sty11.SmallImage = CType(resources.GetObject("Btn_Sty11.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty11.Text = "Purple with Gray"
        '
        'Btn_Sty12
        '
        Me.Btn_Sty12.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty12.Image = CType(resources.GetObject("Btn_Sty12.Image"), System.Drawing.Image)
        Me.Btn_Sty12.SmallImage = CType(resources.GetObject("Btn_Sty12.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty12.Text = "Black 2"
        '
        'Mnu_TC_Exit
        '
        Me.Mnu_TC_Exit.ButtonMoreVisible = False
        Me.Mnu_TC_Exit.Items.Add(Me.Mnu_TC_Btn_Close)
        Me.Mnu_TC_Exit.Text = "Close"
        '
        'Mnu_TC_Btn_Close
        '
        Me.Mnu_TC_Btn_Close.SmallImage = CType(resources.GetObject("Mnu_TC_Btn_Close.SmallImage"), System.Drawing.Image)
        Me.Mnu_TC_Btn_Close.Text = "Close"
        '
        'Mnu_Scheduler
        '
        Me.Mnu_Scheduler.ButtonMoreVisible = False
        Me.Mnu_Scheduler.Text = "Schedule Tasks"
        '
        'Mnu_Btn_Create_Scheduler
        '
        Me.Mnu_Btn_Create_Scheduler.SmallImage = CType(resources.GetObject("Mnu_Btn_Create_Scheduler.SmallImage"), System.Drawing.Image)
        Me.Mnu_Btn_Create_Scheduler.Text = "New"
        '
        'Mnu_Btn_Modify_Scheduler
        '
        Me.Mnu_Btn_Modify_Scheduler.SmallImage = CType(resources.GetObject("Mnu_Btn_Modify_Scheduler.SmallImage"), System.Drawing.Image)
        Me.Mnu_Btn_Modify_Scheduler.Text = "Modify"
        '
        'Mnu_Btn_Delete_Scheduler
        '
        Me.Mnu_Btn_Delete_Scheduler.SmallImage = CType(resources.GetObject("Mnu_Btn_Delete_Scheduler.SmallImage"), System.Drawing.Image)
        Me.Mnu_Btn_Delete_Scheduler.Text = "Delete"
        '
        'Ribbon1
        '
        Me.Ribbon1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Ribbon1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon1.Minimized = False
        Me.Ribbon1.Name = "Ribbon1"
        '
        '
        '
        Me.Ribbon1.OrbDropDown.BorderRoundness = 8
        Me.Ribbon1.OrbDropDown.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon1.OrbDropDown.Name = ""
        Me.Ribbon1.OrbDropDown.Size = New System.Drawing.Size(527, 72)
        Me.Ribbon1.OrbDropDown.TabIndex = 0
        Me.Ribbon1.OrbImage = Nothing
        Me.Ribbon1.OrbStyle = CType(2, System.Windows.Forms.RibbonOrbStyle)
        Me.Ribbon1.OrbVisible = False
        Me.Ribbon1.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.Ribbon1.Size = New System.Drawing.Size(1004, 149)
        Me.Ribbon1.TabIndex = 21
        Me.Ribbon1.Tabs.Add(Me.Mnu_RibbonTab1)
        Me.Ribbon1.TabsMargin = New System.Windows.Forms.Padding(12, 26, 20, 0)
        Me.Ribbon1.TabSpacing = 10
        Me.Ribbon1.Text = "Ribbon1"
        Me.Ribbon1.ThemeColor = CType(3, System.Windows.Forms.RibbonTheme)
        '
        'Btn_Sty13
        '
        Me.Btn_Sty13.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Btn_Sty13.Image = CType(resources.GetObject("Btn_Sty13.Image"), System.Drawing.Image)
        Me.Btn_Sty13.SmallImage = CType(resources.GetObject("Btn_Sty13.SmallImage"), System.Drawing.Image)
        Me.Btn_Sty13.Text = "Dark Blue"
        Me.Btn_Sty13.Visible = False
        '
        'Frm_TC_ViewSchedules
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1004, 547)
        Me.Controls.Add(Me.Ribbon1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_TC_ViewSchedules"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "View Schedules"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Triggers.ResumeLayout(False)
        CType(Me.DgvTrigger, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGVDetails, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGVTasks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Mnu_RibbonTab1 As System.Windows.Forms.RibbonTab
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Triggers As System.Windows.Forms.TabPage
    Friend WithEvents DgvTrigger As T_CAAT.MyDataGridView.MyDataGridView
    Friend WithEvents DGVDetails As T_CAAT.MyDataGridView.MyDataGridView
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGVTasks As T_CAAT.MyDataGridView.MyDataGridView
    Friend WithEvents Mnu_TC_Scheduler As System.Windows.Forms.RibbonPanel
    Friend WithEvents Mnu_Scheduler As System.Windows.Forms.RibbonPanel
    Friend WithEvents Mnu_TC_Tasks As System.Windows.Forms.RibbonPanel
    Friend WithEvents Mnu_Btn_Create_Scheduler As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_Btn_Modify_Scheduler As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_Btn_Delete_Scheduler As System.Windows.Forms.RibbonButton
    Protected WithEvents Ribbon1 As System.Windows.Forms.Ribbon
    Friend WithEvents Mnu_TC_Btn_Create_Scheduler As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_TC_Btn_Modify_Scheduler As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_TC_Btn_Delete_Scheduler As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_TC_Btn_View_Schedules As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_Btn_Run_Task As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_TC_Btn_Function_Details As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_TC_EnabledOrDisable As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_TC_Menu_Theme As System.Windows.Forms.RibbonPanel
    Friend WithEvents Mnu_TC_Exit As System.Windows.Forms.RibbonPanel
    Friend WithEvents Mnu_TC_btn_Themes As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty1 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_sty2 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty3 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty4 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty5 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty6 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty7 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty8 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty9 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty10 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty11 As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty12 As System.Windows.Forms.RibbonButton
    Friend WithEvents Mnu_TC_Btn_Close As System.Windows.Forms.RibbonButton
    Friend WithEvents Btn_Sty13 As System.Windows.Forms.RibbonButton
End Class
