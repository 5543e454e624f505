Partial Class FrmNavigate
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmNavigate))
        Dim DataGridViewCellStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim ChartArea As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim DefaultGridFilterFactory1 As GridViewExtensions.GridFilterFactories.DefaultGridFilterFactory = New GridViewExtensions.GridFilterFactories.DefaultGridFilterFactory
        Me.TLPMain = New System.Windows.Forms.TableLayoutPanel
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblRecords = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblStat = New System.Windows.Forms.ToolStripStatusLabel
        Me.Ribbon1 = New System.Windows.Forms.Ribbon
        Me.RibbonTab1 = New System.Windows.Forms.RibbonTab
        Me.RP_File = New System.Windows.Forms.RibbonPanel
        Me.MenuSaveAs = New System.Windows.Forms.RibbonButton
        Me.MenuExcel = New System.Windows.Forms.RibbonButton
        Me.Mnu_Excel_Chart = New System.Windows.Forms.RibbonButton
        Me.RP_EDIT = New System.Windows.Forms.RibbonPanel
        Me.MenuCopy = New System.Windows.Forms.RibbonButton
        Me.MenuSelectAll = New System.Windows.Forms.RibbonButton
        Me.RP_Sampling = New System.Windows.Forms.RibbonPanel
        Me.MenuSampling = New System.Windows.Forms.RibbonButton
        Me.RP_Settings = New System.Windows.Forms.RibbonPanel
        Me.MnuNumericSettings = New System.Windows.Forms.RibbonButton
        Me.MnuDecimal2 = New System.Windows.Forms.RibbonButton
        Me.MnuDecimal2Comma = New System.Windows.Forms.RibbonButton
        Me.MnuDecimal3 = New System.Windows.Forms.RibbonButton
        Me.MnuDecimal3Comma = New System.Windows.Forms.RibbonButton
        Me.MnuDecimal0 = New System.Windows.Forms.RibbonButton
        Me.MnuDecimal0Comma = New System.Windows.Forms.RibbonButton
        Me.MnuDateSettings = New System.Windows.Forms.RibbonButton
        Me.MnuDate1 = New System.Windows.Forms.RibbonButton
        Me.MnuDate2 = New System.Windows.Forms.RibbonButton
        Me.MnuDate3 = New System.Windows.Forms.RibbonButton
        Me.MnuDate4 = New System.Windows.Forms.RibbonButton
        Me.Mnu_FilterCondition = New System.Windows.Forms.RibbonButton
        Me.Mnu_AndOptions = New System.Windows.Forms.RibbonButton
        Me.Mnu_OROptions = New System.Windows.Forms.RibbonButton
        Me.RP_Reports = New System.Windows.Forms.RibbonPanel
        Me.Mnu_Print = New System.Windows.Forms.RibbonButton
        Me.Mnu_Extract = New System.Windows.Forms.RibbonButton
        Me.RP_Close = New System.Windows.Forms.RibbonPanel
        Me.ClearFilter = New System.Windows.Forms.RibbonButton
        Me.MenuClose = New System.Windows.Forms.RibbonButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl
        Me.Results = New System.Windows.Forms.TabPage
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.DataGridView1 = New T_CAAT.MyDataGridViewResults.MyDataGridViewResults
        Me.Chart = New System.Windows.Forms.TabPage
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.LabelYAxis = New System.Windows.Forms.Label
        Me.LabelXAxis = New System.Windows.Forms.Label
        Me.GrpChart = New System.Windows.Forms.GroupBox
        Me.CmdMagnify = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Funnel1 = New System.Windows.Forms.NumericUpDown
        Me.Rotation = New System.Windows.Forms.NumericUpDown
        Me.Inclination = New System.Windows.Forms.NumericUpDown
        Me.lstDrawingStyle = New System.Windows.Forms.ComboBox
        Me.LstDoughNutRadius = New System.Windows.Forms.ComboBox
        Me.lstLabelStyle = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ChkRotate = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.CboYAxis = New System.Windows.Forms.ComboBox
        Me.CboXAxis = New System.Windows.Forms.ComboBox
        Me.lstChartType = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnCharttwoMagnify = New System.Windows.Forms.Button
        Me.btnCharttwoCopy = New System.Windows.Forms.Button
        Me.chkLabels = New System.Windows.Forms.CheckBox
        Me.btnCharttwoSave = New System.Windows.Forms.Button
        Me.cbogrpBy = New System.Windows.Forms.ComboBox
        Me.LblGrpBy = New System.Windows.Forms.Label
        Me.grpTrendLabels = New System.Windows.Forms.GroupBox
        Me.lblMapVal = New System.Windows.Forms.Label
        Me.lblMape = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblRefField = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblTrendModel = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblTrendFiles = New System.Windows.Forms.Label
        Me.Chart2 = New System.Windows.Forms.DataVisualization.Charting.Chart
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridFilterExtender1 = New GridViewExtensions.DataGridFilterExtender(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MyPrintDocument = New System.Drawing.Printing.PrintDocument
        Me.DataSetResultsBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.RibbonButton1 = New System.Windows.Forms.RibbonButton
        Me.RibbonButton2 = New System.Windows.Forms.RibbonButton
        Me.TLPMain.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Results.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Chart.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GrpChart.SuspendLayout()
        CType(Me.Funnel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Rotation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Inclination, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpTrendLabels.SuspendLayout()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridFilterExtender1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSetResultsBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TLPMain
        '
        Me.TLPMain.ColumnCount = 1
        Me.TLPMain.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLPMain.Controls.Add(Me.StatusStrip1, 0, 2)
        Me.TLPMain.Controls.Add(Me.Ribbon1, 0, 0)
        Me.TLPMain.Controls.Add(Me.Panel1, 0, 1)
        Me.TLPMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TLPMain.Location = New System.Drawing.Point(0, 0)
        Me.TLPMain.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TLPMain.Name = "TLPMain"
        Me.TLPMain.RowCount = 3
        Me.TLPMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 222.0!))
        Me.TLPMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TLPMain.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TLPMain.Size = New System.Drawing.Size(1346, 971)
        Me.TLPMain.TabIndex = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblRecords, Me.lblStat})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 930)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 21, 0)
        Me.StatusStrip1.Size = New System.Drawing.Size(1346, 41)
        Me.StatusStrip1.TabIndex = 20
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblRecords
        '
        Me.lblRecords.Name = "lblRecords"
        Me.lblRecords.Size = New System.Drawing.Size(0, 36)
        '
        'lblStat
        '
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(0, 36)
        '
        'Ribbon1
        '
        Me.Ribbon1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Ribbon1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Ribbon1.Location = New System.Drawing.Point(4, 5)
        Me.Ribbon1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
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
        Me.Ribbon1.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.Ribbon1.OrbVisible = False
        Me.Ribbon1.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.Ribbon1.Size = New System.Drawing.Size(1338, 200)
        Me.Ribbon1.TabIndex = 18
        Me.Ribbon1.Tabs.Add(Me.RibbonTab1)
        Me.Ribbon1.TabsMargin = New System.Windows.Forms.Padding(12, 26, 20, 0)
        Me.Ribbon1.TabSpacing = 10
        Me.Ribbon1.Text = "Ribbon1"
        Me.Ribbon1.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Panels.Add(Me.RP_File)
        Me.RibbonTab1.Panels.Add(Me.RP_EDIT)
        Me.RibbonTab1.Panels.Add(Me.RP_Sampling)
        Me.RibbonTab1.Panels.Add(Me.RP_Settings)
        Me.RibbonTab1.Panels.Add(Me.RP_Reports)
        Me.RibbonTab1.Panels.Add(Me.RP_Close)
        Me.RibbonTab1.Text = "File"
        '
        'RP_File
        '
        Me.RP_File.ButtonMoreVisible = False
        Me.RP_File.Items.Add(Me.MenuSaveAs)
        Me.RP_File.Items.Add(Me.MenuExcel)
        Me.RP_File.Items.Add(Me.Mnu_Excel_Chart)
        Me.RP_File.Text = "File"
        '
        'MenuSaveAs
        '
        Me.MenuSaveAs.Image = My.Resources.Resources.save32
        Me.MenuSaveAs.SmallImage = CType(resources.GetObject("MenuSaveAs.SmallImage"), System.Drawing.Image)
        Me.MenuSaveAs.Text = "Save As"
        '
        'MenuExcel
        '
        Me.MenuExcel.Image = My.Resources.Resources.Exce
        Me.MenuExcel.SmallImage = CType(resources.GetObject("MenuExcel.SmallImage"), System.Drawing.Image)
        Me.MenuExcel.Text = "Excel"
        '
        'Mnu_Excel_Chart
        '
        Me.Mnu_Excel_Chart.Image = My.Resources.Resources.ExcelChart
        Me.Mnu_Excel_Chart.SmallImage = CType(resources.GetObject("Mnu_Excel_Chart.SmallImage"), System.Drawing.Image)
        Me.Mnu_Excel_Chart.Text = "Excel Chart "
        '
        'RP_EDIT
        '
        Me.RP_EDIT.ButtonMoreVisible = False
        Me.RP_EDIT.Items.Add(Me.MenuCopy)
        Me.RP_EDIT.Items.Add(Me.MenuSelectAll)
        Me.RP_EDIT.Text = "Edit"
        '
        'MenuCopy
        '
        Me.MenuCopy.Image = My.Resources.Resources.Copy_32
        Me.MenuCopy.SmallImage = CType(resources.GetObject("MenuCopy.SmallImage"), System.Drawing.Image)
        Me.MenuCopy.Text = "Copy"
        '
        'MenuSelectAll
        '
        Me.MenuSelectAll.Image = My.Resources.Resources.Select_All
        Me.MenuSelectAll.SmallImage = CType(resources.GetObject("MenuSelectAll.SmallImage"), System.Drawing.Image)
        Me.MenuSelectAll.Text = "Select All"
        '
        'RP_Sampling
        '
        Me.RP_Sampling.ButtonMoreVisible = False
        Me.RP_Sampling.Items.Add(Me.MenuSampling)
        Me.RP_Sampling.Text = "Sampling"
        '
        'MenuSampling
        '
        Me.MenuSampling.Enabled = False
        Me.MenuSampling.Image = My.Resources.Resources.addons32
        Me.MenuSampling.SmallImage = CType(resources.GetObject("MenuSampling.SmallImage"), System.Drawing.Image)
        Me.MenuSampling.Text = "Sampling"
        '
        'RP_Settings
        '
        Me.RP_Settings.ButtonMoreVisible = False
        Me.RP_Settings.Items.Add(Me.MnuNumericSettings)
        Me.RP_Settings.Items.Add(Me.MnuDateSettings)
        Me.RP_Settings.Items.Add(Me.Mnu_FilterCondition)
        Me.RP_Settings.Text = "Settings"
        '
        'MnuNumericSettings
        '
        Me.MnuNumericSettings.DropDownItems.Add(Me.MnuDecimal2)
        Me.MnuNumericSettings.DropDownItems.Add(Me.MnuDecimal2Comma)
        Me.MnuNumericSettings.DropDownItems.Add(Me.MnuDecimal3)
        Me.MnuNumericSettings.DropDownItems.Add(Me.MnuDecimal3Comma)
        Me.MnuNumericSettings.DropDownItems.Add(Me.MnuDecimal0)
        Me.MnuNumericSettings.DropDownItems.Add(Me.MnuDecimal0Comma)
        Me.MnuNumericSettings.Image = My.Resources.Resources.MUS
        Me.MnuNumericSettings.SmallImage = CType(resources.GetObject("MnuNumericSettings.SmallImage"), System.Drawing.Image)
        Me.MnuNumericSettings.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.MnuNumericSettings.Text = "Number"
        '
        'MnuDecimal2
        '
        Me.MnuDecimal2.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDecimal2.Image = CType(resources.GetObject("MnuDecimal2.Image"), System.Drawing.Image)
        Me.MnuDecimal2.SmallImage = CType(resources.GetObject("MnuDecimal2.SmallImage"), System.Drawing.Image)
        Me.MnuDecimal2.Text = "1000.1"
        '
        'MnuDecimal2Comma
        '
        Me.MnuDecimal2Comma.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDecimal2Comma.Image = CType(resources.GetObject("MnuDecimal2Comma.Image"), System.Drawing.Image)
        Me.MnuDecimal2Comma.SmallImage = CType(resources.GetObject("MnuDecimal2Comma.SmallImage"), System.Drawing.Image)
        Me.MnuDecimal2Comma.Text = "1,000.1"
        '
        'MnuDecimal3
        '
        Me.MnuDecimal3.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDecimal3.Image = CType(resources.GetObject("MnuDecimal3.Image"), System.Drawing.Image)
        Me.MnuDecimal3.SmallImage = CType(resources.GetObject("MnuDecimal3.SmallImage"), System.Drawing.Image)
        Me.MnuDecimal3.Text = "1000.12"
        '
        'MnuDecimal3Comma
        '
        Me.MnuDecimal3Comma.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDecimal3Comma.Image = CType(resources.GetObject("MnuDecimal3Comma.Image"), System.Drawing.Image)
        Me.MnuDecimal3Comma.SmallImage = CType(resources.GetObject("MnuDecimal3Comma.SmallImage"), System.Drawing.Image)
        Me.MnuDecimal3Comma.Text = "1,000.12"
        '
        'MnuDecimal0
        '
        Me.MnuDecimal0.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDecimal0.Image = CType(resources.GetObject("MnuDecimal0.Image"), System.Drawing.Image)
        Me.MnuDecimal0.SmallImage = CType(resources.GetObject("MnuDecimal0.SmallImage"), System.Drawing.Image)
        Me.MnuDecimal0.Text = "1000"
        '
        'MnuDecimal0Comma
        '
        Me.MnuDecimal0Comma.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDecimal0Comma.Image = CType(resources.GetObject("MnuDecimal0Comma.Image"), System.Drawing.Image)
        Me.MnuDecimal0Comma.SmallImage = CType(resources.GetObject("MnuDecimal0Comma.SmallImage"), System.Drawing.Image)
        Me.MnuDecimal0Comma.Text = "1,000"
        '
        'MnuDateSettings
        '
        Me.MnuDateSettings.DropDownItems.Add(Me.MnuDate1)
        Me.MnuDateSettings.DropDownItems.Add(Me.MnuDate2)
        Me.MnuDateSettings.DropDownItems.Add(Me.MnuDate3)
        Me.MnuDateSettings.DropDownItems.Add(Me.MnuDate4)
        Me.MnuDateSettings.Image = My.Resources.Resources.MIS
        Me.MnuDateSettings.SmallImage = CType(resources.GetObject("MnuDateSettings.SmallImage"), System.Drawing.Image)
        Me.MnuDateSettings.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.MnuDateSettings.Text = "Date"
        '
        'MnuDate1
        '
        Me.MnuDate1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDate1.Image = CType(resources.GetObject("MnuDate1.Image"), System.Drawing.Image)
        Me.MnuDate1.SmallImage = CType(resources.GetObject("MnuDate1.SmallImage"), System.Drawing.Image)
        Me.MnuDate1.Text = "01 April 2012"
        '
        'MnuDate2
        '
        Me.MnuDate2.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDate2.Image = CType(resources.GetObject("MnuDate2.Image"), System.Drawing.Image)
        Me.MnuDate2.SmallImage = CType(resources.GetObject("MnuDate2.SmallImage"), System.Drawing.Image)
        Me.MnuDate2.Text = "01-12-2012"
        '
        'MnuDate3
        '
        Me.MnuDate3.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDate3.Image = CType(resources.GetObject("MnuDate3.Image"), System.Drawing.Image)
        Me.MnuDate3.SmallImage = CType(resources.GetObject("MnuDate3.SmallImage"), System.Drawing.Image)
        Me.MnuDate3.Text = "12-01-2012"
        '
        'MnuDate4
        '
        Me.MnuDate4.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.MnuDate4.Image = CType(resources.GetObject("MnuDate4.Image"), System.Drawing.Image)
        Me.MnuDate4.SmallImage = CType(resources.GetObject("MnuDate4.SmallImage"), System.Drawing.Image)
        Me.MnuDate4.Text = "01/12/2012"
        '
        'Mnu_FilterCondition
        '
        Me.Mnu_FilterCondition.DropDownItems.Add(Me.Mnu_AndOptions)
        Me.Mnu_FilterCondition.DropDownItems.Add(Me.Mnu_OROptions)
        Me.Mnu_FilterCondition.Image = My.Resources.Resources.Filter_options_icon
        Me.Mnu_FilterCondition.SmallImage = CType(resources.GetObject("Mnu_FilterCondition.SmallImage"), System.Drawing.Image)
        Me.Mnu_FilterCondition.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.Mnu_FilterCondition.Text = "Filter Options"
        '
        'Mnu_AndOptions
        '
        Me.Mnu_AndOptions.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Mnu_AndOptions.Image = CType(resources.GetObject("Mnu_AndOptions.Image"), System.Drawing.Image)
        Me.Mnu_AndOptions.SmallImage = CType(resources.GetObject("Mnu_AndOptions.SmallImage"), System.Drawing.Image)
        Me.Mnu_AndOptions.Text = "And Conditiion"
        '
        'Mnu_OROptions
        '
        Me.Mnu_OROptions.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.Mnu_OROptions.Image = CType(resources.GetObject("Mnu_OROptions.Image"), System.Drawing.Image)
        Me.Mnu_OROptions.SmallImage = CType(resources.GetObject("Mnu_OROptions.SmallImage"), System.Drawing.Image)
        Me.Mnu_OROptions.Text = "OR Condition"
        '
        'RP_Reports
        '
        Me.RP_Reports.ButtonMoreVisible = False
        Me.RP_Reports.Items.Add(Me.Mnu_Print)
        Me.RP_Reports.Items.Add(Me.Mnu_Extract)
        Me.RP_Reports.Text = "Reports"
        '
        'Mnu_Print
        '
        Me.Mnu_Print.Image = My.Resources.Resources.printpreview32
        Me.Mnu_Print.SmallImage = CType(resources.GetObject("Mnu_Print.SmallImage"), System.Drawing.Image)
        Me.Mnu_Print.Text = "Print Preview"
        '
        'Mnu_Extract
        '
        Me.Mnu_Extract.Enabled = False
        Me.Mnu_Extract.Image = My.Resources.Resources.extract_icon
        Me.Mnu_Extract.SmallImage = CType(resources.GetObject("Mnu_Extract.SmallImage"), System.Drawing.Image)
        Me.Mnu_Extract.Text = "Extract"
        Me.Mnu_Extract.ToolTip = "Extract the records from the result."
        '
        'RP_Close
        '
        Me.RP_Close.ButtonMoreVisible = False
        Me.RP_Close.Items.Add(Me.ClearFilter)
        Me.RP_Close.Items.Add(Me.MenuClose)
        Me.RP_Close.Text = "Close"
        '
        'ClearFilter
        '
        Me.ClearFilter.Image = My.Resources.Resources.ClearFiler_Nav
        Me.ClearFilter.SmallImage = My.Resources.Resources.filter_delete_icon
        Me.ClearFilter.Text = "Clear   Filter"
        '
        'MenuClose
        '
        Me.MenuClose.Image = My.Resources.Resources.Delete
        Me.MenuClose.SmallImage = CType(resources.GetObject("MenuClose.SmallImage"), System.Drawing.Image)
        Me.MenuClose.Text = "Close"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabControl1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(4, 227)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1338, 698)
        Me.Panel1.TabIndex = 19
        '
        'TabControl1
        '
        Me.TabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        Me.TabControl1.Controls.Add(Me.Results)
        Me.TabControl1.Controls.Add(Me.Chart)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.Chrome
        '
        '
        '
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
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1338, 698)
        Me.TabControl1.TabIndex = 16
        '
        'Results
        '
        Me.Results.Controls.Add(Me.TableLayoutPanel1)
        Me.Results.Location = New System.Drawing.Point(4, 4)
        Me.Results.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Results.Name = "Results"
        Me.Results.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Results.Size = New System.Drawing.Size(1330, 660)
        Me.Results.TabIndex = 0
        Me.Results.Text = "Results"
        Me.Results.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.DataGridView1, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 5)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1322, 650)
        Me.TableLayoutPanel1.TabIndex = 14
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.AutoFilter = True
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.White
        Me.DataGridView1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.DataGridView1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.GridColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.DataGridView1.Location = New System.Drawing.Point(4, 54)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DataGridView1.Size = New System.Drawing.Size(1314, 591)
        Me.DataGridView1.TabIndex = 13
        '
        'Chart
        '
        Me.Chart.Controls.Add(Me.SplitContainer1)
        Me.Chart.Location = New System.Drawing.Point(4, 4)
        Me.Chart.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Chart.Name = "Chart"
        Me.Chart.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Chart.Size = New System.Drawing.Size(1330, 660)
        Me.Chart.TabIndex = 1
        Me.Chart.Text = "Chart"
        Me.Chart.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(4, 5)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelYAxis)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelXAxis)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GrpChart)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CboYAxis)
        Me.SplitContainer1.Panel1.Controls.Add(Me.CboXAxis)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstChartType)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1322, 650)
        Me.SplitContainer1.SplitterDistance = 423
        Me.SplitContainer1.SplitterWidth = 6
        Me.SplitContainer1.TabIndex = 38
        '
        'LabelYAxis
        '
        Me.LabelYAxis.AutoSize = True
        Me.LabelYAxis.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelYAxis.Location = New System.Drawing.Point(18, 60)
        Me.LabelYAxis.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelYAxis.Name = "LabelYAxis"
        Me.LabelYAxis.Size = New System.Drawing.Size(53, 20)
        Me.LabelYAxis.TabIndex = 57
        Me.LabelYAxis.Text = "Y Axis"
        '
        'LabelXAxis
        '
        Me.LabelXAxis.AutoSize = True
        Me.LabelXAxis.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelXAxis.Location = New System.Drawing.Point(18, 19)
        Me.LabelXAxis.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelXAxis.Name = "LabelXAxis"
        Me.LabelXAxis.Size = New System.Drawing.Size(61, 20)
        Me.LabelXAxis.TabIndex = 56
        Me.LabelXAxis.Text = "X Axsis"
        '
        'GrpChart
        '
        Me.GrpChart.Controls.Add(Me.CmdMagnify)
        Me.GrpChart.Controls.Add(Me.Button2)
        Me.GrpChart.Controls.Add(Me.Button1)
        Me.GrpChart.Controls.Add(Me.Funnel1)
        Me.GrpChart.Controls.Add(Me.Rotation)
        Me.GrpChart.Controls.Add(Me.Inclination)
        Me.GrpChart.Controls.Add(Me.lstDrawingStyle)
        Me.GrpChart.Controls.Add(Me.LstDoughNutRadius)
        Me.GrpChart.Controls.Add(Me.lstLabelStyle)
        Me.GrpChart.Controls.Add(Me.Label4)
        Me.GrpChart.Controls.Add(Me.Label3)
        Me.GrpChart.Controls.Add(Me.Label2)
        Me.GrpChart.Controls.Add(Me.ChkRotate)
        Me.GrpChart.Controls.Add(Me.Label5)
        Me.GrpChart.Location = New System.Drawing.Point(8, 171)
        Me.GrpChart.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GrpChart.Name = "GrpChart"
        Me.GrpChart.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GrpChart.Size = New System.Drawing.Size(444, 465)
        Me.GrpChart.TabIndex = 55
        Me.GrpChart.TabStop = False
        '
        'CmdMagnify
        '
        Me.CmdMagnify.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CmdMagnify.Location = New System.Drawing.Point(161, 245)
        Me.CmdMagnify.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CmdMagnify.Name = "CmdMagnify"
        Me.CmdMagnify.Size = New System.Drawing.Size(186, 35)
        Me.CmdMagnify.TabIndex = 61
        Me.CmdMagnify.Text = "Magnify Chart"
        Me.CmdMagnify.UseVisualStyleBackColor = True
        Me.CmdMagnify.Visible = False
        '
        'Button2
        '
        Me.Button2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button2.Location = New System.Drawing.Point(161, 348)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(186, 35)
        Me.Button2.TabIndex = 59
        Me.Button2.Text = "Copy Chart"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(161, 302)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(186, 35)
        Me.Button1.TabIndex = 58
        Me.Button1.Text = "Save Chart"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Funnel1
        '
        Me.Funnel1.Location = New System.Drawing.Point(161, 140)
        Me.Funnel1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Funnel1.Name = "Funnel1"
        Me.Funnel1.Size = New System.Drawing.Size(84, 26)
        Me.Funnel1.TabIndex = 0
        '
        'Rotation
        '
        Me.Rotation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Rotation.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Rotation.Location = New System.Drawing.Point(161, 95)
        Me.Rotation.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Rotation.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Rotation.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Rotation.Name = "Rotation"
        Me.Rotation.Size = New System.Drawing.Size(84, 26)
        Me.Rotation.TabIndex = 57
        Me.Rotation.Value = New Decimal(New Integer() {15, 0, 0, 0})
        Me.Rotation.Visible = False
        '
        'Inclination
        '
        Me.Inclination.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Inclination.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.Inclination.Location = New System.Drawing.Point(161, 52)
        Me.Inclination.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Inclination.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Inclination.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Inclination.Name = "Inclination"
        Me.Inclination.Size = New System.Drawing.Size(84, 26)
        Me.Inclination.TabIndex = 56
        Me.Inclination.Value = New Decimal(New Integer() {15, 0, 0, 0})
        Me.Inclination.Visible = False
        '
        'lstDrawingStyle
        '
        Me.lstDrawingStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstDrawingStyle.FormattingEnabled = True
        Me.lstDrawingStyle.Location = New System.Drawing.Point(161, 180)
        Me.lstDrawingStyle.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lstDrawingStyle.Name = "lstDrawingStyle"
        Me.lstDrawingStyle.Size = New System.Drawing.Size(184, 28)
        Me.lstDrawingStyle.TabIndex = 48
        Me.lstDrawingStyle.Visible = False
        '
        'LstDoughNutRadius
        '
        Me.LstDoughNutRadius.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LstDoughNutRadius.FormattingEnabled = True
        Me.LstDoughNutRadius.Items.AddRange(New Object() {"20", "30", "40", "50", "60", "70", "80"})
        Me.LstDoughNutRadius.Location = New System.Drawing.Point(161, 95)
        Me.LstDoughNutRadius.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.LstDoughNutRadius.Name = "LstDoughNutRadius"
        Me.LstDoughNutRadius.Size = New System.Drawing.Size(184, 28)
        Me.LstDoughNutRadius.TabIndex = 47
        Me.LstDoughNutRadius.Visible = False
        '
        'lstLabelStyle
        '
        Me.lstLabelStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstLabelStyle.FormattingEnabled = True
        Me.lstLabelStyle.Location = New System.Drawing.Point(161, 52)
        Me.lstLabelStyle.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lstLabelStyle.Name = "lstLabelStyle"
        Me.lstLabelStyle.Size = New System.Drawing.Size(184, 28)
        Me.lstLabelStyle.TabIndex = 45
        Me.lstLabelStyle.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(14, 145)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 20)
        Me.Label4.TabIndex = 39
        Me.Label4.Text = "Label4"
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(14, 99)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(57, 20)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "Label3"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(14, 58)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 20)
        Me.Label2.TabIndex = 38
        Me.Label2.Text = "Label2"
        Me.Label2.Visible = False
        '
        'ChkRotate
        '
        Me.ChkRotate.AutoSize = True
        Me.ChkRotate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ChkRotate.Location = New System.Drawing.Point(161, 142)
        Me.ChkRotate.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.ChkRotate.Name = "ChkRotate"
        Me.ChkRotate.Size = New System.Drawing.Size(22, 21)
        Me.ChkRotate.TabIndex = 50
        Me.ChkRotate.UseVisualStyleBackColor = True
        Me.ChkRotate.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(14, 192)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 20)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Label5"
        Me.Label5.Visible = False
        '
        'CboYAxis
        '
        Me.CboYAxis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboYAxis.FormattingEnabled = True
        Me.CboYAxis.Location = New System.Drawing.Point(171, 55)
        Me.CboYAxis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CboYAxis.Name = "CboYAxis"
        Me.CboYAxis.Size = New System.Drawing.Size(184, 28)
        Me.CboYAxis.TabIndex = 54
        '
        'CboXAxis
        '
        Me.CboXAxis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboXAxis.FormattingEnabled = True
        Me.CboXAxis.Location = New System.Drawing.Point(171, 14)
        Me.CboXAxis.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CboXAxis.Name = "CboXAxis"
        Me.CboXAxis.Size = New System.Drawing.Size(184, 28)
        Me.CboXAxis.TabIndex = 52
        '
        'lstChartType
        '
        Me.lstChartType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstChartType.FormattingEnabled = True
        Me.lstChartType.Items.AddRange(New Object() {"Bar", "Funnel", "Cylinder", "Point", "Bubble", "Line", "Spline", "Area", "SplineArea", "Pie", "Doughnut", "Polar", "Radar", "Pyramid", "Range", "SplineRange", "StepLine", "FastLine", "Column"})
        Me.lstChartType.Location = New System.Drawing.Point(171, 94)
        Me.lstChartType.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lstChartType.Name = "lstChartType"
        Me.lstChartType.Size = New System.Drawing.Size(184, 28)
        Me.lstChartType.TabIndex = 41
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(18, 99)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 20)
        Me.Label1.TabIndex = 37
        Me.Label1.Text = "Chart &Type:"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 4)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TabPage1.Size = New System.Drawing.Size(1330, 660)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "Chart"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(4, 5)
        Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.grpTrendLabels)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Chart2)
        Me.SplitContainer2.Size = New System.Drawing.Size(1322, 650)
        Me.SplitContainer2.SplitterDistance = 435
        Me.SplitContainer2.SplitterWidth = 6
        Me.SplitContainer2.TabIndex = 40
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnCharttwoMagnify)
        Me.GroupBox2.Controls.Add(Me.btnCharttwoCopy)
        Me.GroupBox2.Controls.Add(Me.chkLabels)
        Me.GroupBox2.Controls.Add(Me.btnCharttwoSave)
        Me.GroupBox2.Controls.Add(Me.cbogrpBy)
        Me.GroupBox2.Controls.Add(Me.LblGrpBy)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 265)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(426, 271)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        '
        'btnCharttwoMagnify
        '
        Me.btnCharttwoMagnify.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCharttwoMagnify.Location = New System.Drawing.Point(144, 126)
        Me.btnCharttwoMagnify.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCharttwoMagnify.Name = "btnCharttwoMagnify"
        Me.btnCharttwoMagnify.Size = New System.Drawing.Size(153, 35)
        Me.btnCharttwoMagnify.TabIndex = 68
        Me.btnCharttwoMagnify.Text = "Magnify Chart"
        Me.btnCharttwoMagnify.UseVisualStyleBackColor = True
        '
        'btnCharttwoCopy
        '
        Me.btnCharttwoCopy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCharttwoCopy.Location = New System.Drawing.Point(144, 215)
        Me.btnCharttwoCopy.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCharttwoCopy.Name = "btnCharttwoCopy"
        Me.btnCharttwoCopy.Size = New System.Drawing.Size(153, 35)
        Me.btnCharttwoCopy.TabIndex = 67
        Me.btnCharttwoCopy.Text = "Copy Chart"
        Me.btnCharttwoCopy.UseVisualStyleBackColor = True
        '
        'chkLabels
        '
        Me.chkLabels.AutoSize = True
        Me.chkLabels.Checked = True
        Me.chkLabels.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLabels.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chkLabels.Location = New System.Drawing.Point(144, 75)
        Me.chkLabels.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.chkLabels.Name = "chkLabels"
        Me.chkLabels.Size = New System.Drawing.Size(122, 24)
        Me.chkLabels.TabIndex = 65
        Me.chkLabels.Text = "Point Labels"
        Me.chkLabels.UseVisualStyleBackColor = True
        '
        'btnCharttwoSave
        '
        Me.btnCharttwoSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCharttwoSave.Location = New System.Drawing.Point(144, 171)
        Me.btnCharttwoSave.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCharttwoSave.Name = "btnCharttwoSave"
        Me.btnCharttwoSave.Size = New System.Drawing.Size(153, 35)
        Me.btnCharttwoSave.TabIndex = 66
        Me.btnCharttwoSave.Text = "Save Chart"
        Me.btnCharttwoSave.UseVisualStyleBackColor = True
        '
        'cbogrpBy
        '
        Me.cbogrpBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbogrpBy.FormattingEnabled = True
        Me.cbogrpBy.Location = New System.Drawing.Point(144, 34)
        Me.cbogrpBy.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cbogrpBy.Name = "cbogrpBy"
        Me.cbogrpBy.Size = New System.Drawing.Size(250, 28)
        Me.cbogrpBy.TabIndex = 1
        '
        'LblGrpBy
        '
        Me.LblGrpBy.AutoSize = True
        Me.LblGrpBy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LblGrpBy.Location = New System.Drawing.Point(22, 39)
        Me.LblGrpBy.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblGrpBy.Name = "LblGrpBy"
        Me.LblGrpBy.Size = New System.Drawing.Size(79, 20)
        Me.LblGrpBy.TabIndex = 0
        Me.LblGrpBy.Text = "Audit Unit"
        '
        'grpTrendLabels
        '
        Me.grpTrendLabels.Controls.Add(Me.lblMapVal)
        Me.grpTrendLabels.Controls.Add(Me.lblMape)
        Me.grpTrendLabels.Controls.Add(Me.Label9)
        Me.grpTrendLabels.Controls.Add(Me.lblRefField)
        Me.grpTrendLabels.Controls.Add(Me.Label7)
        Me.grpTrendLabels.Controls.Add(Me.lblTrendModel)
        Me.grpTrendLabels.Controls.Add(Me.Label6)
        Me.grpTrendLabels.Controls.Add(Me.lblTrendFiles)
        Me.grpTrendLabels.Location = New System.Drawing.Point(9, 25)
        Me.grpTrendLabels.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpTrendLabels.Name = "grpTrendLabels"
        Me.grpTrendLabels.Padding = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.grpTrendLabels.Size = New System.Drawing.Size(426, 231)
        Me.grpTrendLabels.TabIndex = 1
        Me.grpTrendLabels.TabStop = False
        '
        'lblMapVal
        '
        Me.lblMapVal.AutoSize = True
        Me.lblMapVal.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMapVal.Location = New System.Drawing.Point(183, 139)
        Me.lblMapVal.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMapVal.Name = "lblMapVal"
        Me.lblMapVal.Size = New System.Drawing.Size(0, 20)
        Me.lblMapVal.TabIndex = 7
        '
        'lblMape
        '
        Me.lblMape.AutoSize = True
        Me.lblMape.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMape.Location = New System.Drawing.Point(22, 139)
        Me.lblMape.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMape.Name = "lblMape"
        Me.lblMape.Size = New System.Drawing.Size(54, 20)
        Me.lblMape.TabIndex = 6
        Me.lblMape.Text = "MAPE"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label9.Location = New System.Drawing.Point(183, 192)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(0, 20)
        Me.Label9.TabIndex = 5
        '
        'lblRefField
        '
        Me.lblRefField.AutoSize = True
        Me.lblRefField.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRefField.Location = New System.Drawing.Point(22, 192)
        Me.lblRefField.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRefField.Name = "lblRefField"
        Me.lblRefField.Size = New System.Drawing.Size(122, 20)
        Me.lblRefField.TabIndex = 4
        Me.lblRefField.Text = "Reference Field"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(183, 91)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(0, 20)
        Me.Label7.TabIndex = 3
        '
        'lblTrendModel
        '
        Me.lblTrendModel.AutoSize = True
        Me.lblTrendModel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTrendModel.Location = New System.Drawing.Point(22, 91)
        Me.lblTrendModel.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTrendModel.Name = "lblTrendModel"
        Me.lblTrendModel.Size = New System.Drawing.Size(97, 20)
        Me.lblTrendModel.TabIndex = 2
        Me.lblTrendModel.Text = "Trend Model"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(183, 40)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(0, 20)
        Me.Label6.TabIndex = 1
        '
        'lblTrendFiles
        '
        Me.lblTrendFiles.AutoSize = True
        Me.lblTrendFiles.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTrendFiles.Location = New System.Drawing.Point(22, 40)
        Me.lblTrendFiles.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTrendFiles.Name = "lblTrendFiles"
        Me.lblTrendFiles.Size = New System.Drawing.Size(88, 20)
        Me.lblTrendFiles.TabIndex = 0
        Me.lblTrendFiles.Text = "Trend Field"
        '
        'Chart2
        '
        ChartArea.Name = "ChartArea1"
        Me.Chart2.ChartAreas.Add(ChartArea)
        Me.Chart2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart2.Location = New System.Drawing.Point(0, 0)
        Me.Chart2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Chart2.Name = "Chart2"
        Me.Chart2.Size = New System.Drawing.Size(881, 650)
        Me.Chart2.TabIndex = 1
        '
        'DataGridFilterExtender1
        '
        Me.DataGridFilterExtender1.DataGridView = Nothing
        DefaultGridFilterFactory1.CreateDistinctGridFilters = False
        DefaultGridFilterFactory1.DefaultGridFilterType = GetType(GridViewExtensions.GridFilters.TextGridFilter)
        DefaultGridFilterFactory1.DefaultShowDateInBetweenOperator = False
        DefaultGridFilterFactory1.DefaultShowNumericInBetweenOperator = False
        DefaultGridFilterFactory1.HandleEnumerationTypes = True
        DefaultGridFilterFactory1.MaximumDistinctValues = 20
        Me.DataGridFilterExtender1.FilterFactory = DefaultGridFilterFactory1
        Me.DataGridFilterExtender1.FilterText = ""
        '
        'RibbonButton1
        '
        Me.RibbonButton1.Enabled = False
        Me.RibbonButton1.Image = My.Resources.Resources.addons32
        Me.RibbonButton1.SmallImage = CType(resources.GetObject("RibbonButton1.SmallImage"), System.Drawing.Image)
        Me.RibbonButton1.Text = "Sampling"
        '
        'RibbonButton2
        '
        Me.RibbonButton2.Image = My.Resources.Resources.Exce
        Me.RibbonButton2.SmallImage = CType(resources.GetObject("RibbonButton2.SmallImage"), System.Drawing.Image)
        Me.RibbonButton2.Text = "Excel"
        '
        'FrmNavigate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1346, 971)
        Me.Controls.Add(Me.TLPMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimizeBox = False
        Me.Name = "FrmNavigate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Result Form"
        Me.TLPMain.ResumeLayout(False)
        Me.TLPMain.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Results.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Chart.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GrpChart.ResumeLayout(False)
        Me.GrpChart.PerformLayout()
        CType(Me.Funnel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Rotation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Inclination, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpTrendLabels.ResumeLayout(False)
        Me.grpTrendLabels.PerformLayout()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridFilterExtender1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSetResultsBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
