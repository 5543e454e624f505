<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Search_and_Run_eCAAT_BI_TS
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
        Me.components = New System.ComponentModel.Container()
        Dim DefaultGridFilterFactory1 As GridViewExtensions.GridFilterFactories.DefaultGridFilterFactory = New GridViewExtensions.GridFilterFactories.DefaultGridFilterFactory()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Search_and_Run_eCAAT_BI_TS))
        Me.Tbl_OuterPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Grp_Favourite = New System.Windows.Forms.GroupBox()
        Me.Rb_ViewFavourite = New System.Windows.Forms.RadioButton()
        Me.Rb_AddFavourite = New System.Windows.Forms.RadioButton()
        Me.Rb_Favourite = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Nup_NoOfRecords = New System.Windows.Forms.NumericUpDown()
        Me.Lbl_MnuName = New System.Windows.Forms.Label()
        Me.Rb_Recently = New System.Windows.Forms.RadioButton()
        Me.Lbl_SearchType = New System.Windows.Forms.Label()
        Me.Rb_Frequent = New System.Windows.Forms.RadioButton()
        Me.RB_Functions = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Btn_AddToFavourite = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Run = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DGVResults1 = New System.Windows.Forms.DataGridView()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Txt_FunctionName = New System.Windows.Forms.TextBox()
        Me.Txt_MenuName = New System.Windows.Forms.TextBox()
        Me.Txt_PanelName = New System.Windows.Forms.TextBox()
        Me.DataGridFilterExtender1 = New GridViewExtensions.DataGridFilterExtender(Me.components)
        Me.Tbl_OuterPanel.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_Favourite.SuspendLayout()
        CType(Me.Nup_NoOfRecords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.DGVResults1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.DataGridFilterExtender1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Tbl_OuterPanel
        '
        Me.Tbl_OuterPanel.ColumnCount = 1
        Me.Tbl_OuterPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tbl_OuterPanel.Controls.Add(Me.GroupBox1, 0, 0)
        Me.Tbl_OuterPanel.Controls.Add(Me.GroupBox2, 0, 3)
        Me.Tbl_OuterPanel.Controls.Add(Me.Panel1, 0, 2)
        Me.Tbl_OuterPanel.Controls.Add(Me.TableLayoutPanel1, 0, 1)
        Me.Tbl_OuterPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tbl_OuterPanel.Location = New System.Drawing.Point(0, 0)
        Me.Tbl_OuterPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.Tbl_OuterPanel.Name = "Tbl_OuterPanel"
        Me.Tbl_OuterPanel.RowCount = 4
        Me.Tbl_OuterPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 95.0!))
        Me.Tbl_OuterPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 47.0!))
        Me.Tbl_OuterPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.Tbl_OuterPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 63.0!))
        Me.Tbl_OuterPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 25.0!))
        Me.Tbl_OuterPanel.Size = New System.Drawing.Size(871, 487)
        Me.Tbl_OuterPanel.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Grp_Favourite)
        Me.GroupBox1.Controls.Add(Me.Rb_Favourite)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Nup_NoOfRecords)
        Me.GroupBox1.Controls.Add(Me.Lbl_MnuName)
        Me.GroupBox1.Controls.Add(Me.Rb_Recently)
        Me.GroupBox1.Controls.Add(Me.Lbl_SearchType)
        Me.GroupBox1.Controls.Add(Me.Rb_Frequent)
        Me.GroupBox1.Controls.Add(Me.RB_Functions)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(4, 4)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(863, 87)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Grp_Favourite
        '
        Me.Grp_Favourite.Controls.Add(Me.Rb_ViewFavourite)
        Me.Grp_Favourite.Controls.Add(Me.Rb_AddFavourite)
        Me.Grp_Favourite.Enabled = False
        Me.Grp_Favourite.Location = New System.Drawing.Point(653, 10)
        Me.Grp_Favourite.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Grp_Favourite.Name = "Grp_Favourite"
        Me.Grp_Favourite.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Grp_Favourite.Size = New System.Drawing.Size(207, 39)
        Me.Grp_Favourite.TabIndex = 40
        Me.Grp_Favourite.TabStop = False
        '
        'Rb_ViewFavourite
        '
        Me.Rb_ViewFavourite.AutoSize = True
        Me.Rb_ViewFavourite.Location = New System.Drawing.Point(124, 12)
        Me.Rb_ViewFavourite.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Rb_ViewFavourite.Name = "Rb_ViewFavourite"
        Me.Rb_ViewFavourite.Size = New System.Drawing.Size(57, 20)
        Me.Rb_ViewFavourite.TabIndex = 1
        Me.Rb_ViewFavourite.TabStop = True
        Me.Rb_ViewFavourite.Text = "View"
        Me.Rb_ViewFavourite.UseVisualStyleBackColor = True
        '
        'Rb_AddFavourite
        '
        Me.Rb_AddFavourite.AutoSize = True
        Me.Rb_AddFavourite.Location = New System.Drawing.Point(15, 12)
        Me.Rb_AddFavourite.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Rb_AddFavourite.Name = "Rb_AddFavourite"
        Me.Rb_AddFavourite.Size = New System.Drawing.Size(73, 20)
        Me.Rb_AddFavourite.TabIndex = 0
        Me.Rb_AddFavourite.TabStop = True
        Me.Rb_AddFavourite.Text = "To Add"
        Me.Rb_AddFavourite.UseVisualStyleBackColor = True
        '
        'Rb_Favourite
        '
        Me.Rb_Favourite.AutoSize = True
        Me.Rb_Favourite.Location = New System.Drawing.Point(549, 20)
        Me.Rb_Favourite.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Rb_Favourite.Name = "Rb_Favourite"
        Me.Rb_Favourite.Size = New System.Drawing.Size(91, 20)
        Me.Rb_Favourite.TabIndex = 39
        Me.Rb_Favourite.TabStop = True
        Me.Rb_Favourite.Text = "Favourites"
        Me.Rb_Favourite.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(735, 63)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "(SEARCH HERE)"
        '
        'Nup_NoOfRecords
        '
        Me.Nup_NoOfRecords.Enabled = False
        Me.Nup_NoOfRecords.Location = New System.Drawing.Point(267, 55)
        Me.Nup_NoOfRecords.Margin = New System.Windows.Forms.Padding(4)
        Me.Nup_NoOfRecords.Maximum = New Decimal(New Integer() {44, 0, 0, 0})
        Me.Nup_NoOfRecords.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Nup_NoOfRecords.Name = "Nup_NoOfRecords"
        Me.Nup_NoOfRecords.ReadOnly = True
        Me.Nup_NoOfRecords.Size = New System.Drawing.Size(100, 22)
        Me.Nup_NoOfRecords.TabIndex = 21
        Me.Nup_NoOfRecords.Value = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Nup_NoOfRecords.Visible = False
        '
        'Lbl_MnuName
        '
        Me.Lbl_MnuName.AutoSize = True
        Me.Lbl_MnuName.Enabled = False
        Me.Lbl_MnuName.Location = New System.Drawing.Point(32, 57)
        Me.Lbl_MnuName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_MnuName.Name = "Lbl_MnuName"
        Me.Lbl_MnuName.Size = New System.Drawing.Size(208, 16)
        Me.Lbl_MnuName.TabIndex = 20
        Me.Lbl_MnuName.Text = "Select Top Most No Of Functions :"
        Me.Lbl_MnuName.Visible = False
        '
        'Rb_Recently
        '
        Me.Rb_Recently.AutoSize = True
        Me.Rb_Recently.Location = New System.Drawing.Point(407, 20)
        Me.Rb_Recently.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Recently.Name = "Rb_Recently"
        Me.Rb_Recently.Size = New System.Drawing.Size(117, 20)
        Me.Rb_Recently.TabIndex = 18
        Me.Rb_Recently.Text = "Recently Used"
        Me.Rb_Recently.UseVisualStyleBackColor = True
        '
        'Lbl_SearchType
        '
        Me.Lbl_SearchType.AutoSize = True
        Me.Lbl_SearchType.Location = New System.Drawing.Point(32, 20)
        Me.Lbl_SearchType.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_SearchType.Name = "Lbl_SearchType"
        Me.Lbl_SearchType.Size = New System.Drawing.Size(75, 16)
        Me.Lbl_SearchType.TabIndex = 17
        Me.Lbl_SearchType.Text = "Search By :"
        '
        'Rb_Frequent
        '
        Me.Rb_Frequent.AutoSize = True
        Me.Rb_Frequent.Location = New System.Drawing.Point(248, 20)
        Me.Rb_Frequent.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Frequent.Name = "Rb_Frequent"
        Me.Rb_Frequent.Size = New System.Drawing.Size(127, 20)
        Me.Rb_Frequent.TabIndex = 16
        Me.Rb_Frequent.Text = "Frequently Used"
        Me.Rb_Frequent.UseVisualStyleBackColor = True
        '
        'RB_Functions
        '
        Me.RB_Functions.AutoSize = True
        Me.RB_Functions.Checked = True
        Me.RB_Functions.Location = New System.Drawing.Point(131, 20)
        Me.RB_Functions.Margin = New System.Windows.Forms.Padding(4)
        Me.RB_Functions.Name = "RB_Functions"
        Me.RB_Functions.Size = New System.Drawing.Size(85, 20)
        Me.RB_Functions.TabIndex = 15
        Me.RB_Functions.TabStop = True
        Me.RB_Functions.Text = "Functions"
        Me.RB_Functions.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Btn_AddToFavourite)
        Me.GroupBox2.Controls.Add(Me.Btn_Cancel)
        Me.GroupBox2.Controls.Add(Me.Btn_Run)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(4, 428)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(863, 55)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        '
        'Btn_AddToFavourite
        '
        Me.Btn_AddToFavourite.Enabled = False
        Me.Btn_AddToFavourite.Location = New System.Drawing.Point(501, 15)
        Me.Btn_AddToFavourite.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_AddToFavourite.Name = "Btn_AddToFavourite"
        Me.Btn_AddToFavourite.Size = New System.Drawing.Size(140, 34)
        Me.Btn_AddToFavourite.TabIndex = 2
        Me.Btn_AddToFavourite.Text = "Add To Favourites"
        Me.Btn_AddToFavourite.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(756, 15)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 34)
        Me.Btn_Cancel.TabIndex = 1
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Run
        '
        Me.Btn_Run.Location = New System.Drawing.Point(649, 15)
        Me.Btn_Run.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Run.Name = "Btn_Run"
        Me.Btn_Run.Size = New System.Drawing.Size(100, 34)
        Me.Btn_Run.TabIndex = 0
        Me.Btn_Run.Text = "Run"
        Me.Btn_Run.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DGVResults1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(4, 146)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(863, 274)
        Me.Panel1.TabIndex = 16
        '
        'DGVResults1
        '
        Me.DGVResults1.AllowUserToAddRows = False
        Me.DGVResults1.AllowUserToDeleteRows = False
        Me.DGVResults1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGVResults1.BackgroundColor = System.Drawing.Color.White
        Me.DGVResults1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVResults1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGVResults1.Location = New System.Drawing.Point(0, 0)
        Me.DGVResults1.Margin = New System.Windows.Forms.Padding(4)
        Me.DGVResults1.Name = "DGVResults1"
        Me.DGVResults1.ReadOnly = True
        Me.DGVResults1.RowHeadersWidth = 51
        Me.DGVResults1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGVResults1.Size = New System.Drawing.Size(863, 274)
        Me.DGVResults1.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 47.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 133.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 709.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Txt_FunctionName, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Txt_MenuName, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Txt_PanelName, 1, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 99)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(863, 39)
        Me.TableLayoutPanel1.TabIndex = 17
        '
        'Txt_FunctionName
        '
        Me.Txt_FunctionName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Txt_FunctionName.Location = New System.Drawing.Point(384, 4)
        Me.Txt_FunctionName.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_FunctionName.Multiline = True
        Me.Txt_FunctionName.Name = "Txt_FunctionName"
        Me.Txt_FunctionName.Size = New System.Drawing.Size(701, 31)
        Me.Txt_FunctionName.TabIndex = 0
        '
        'Txt_MenuName
        '
        Me.Txt_MenuName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Txt_MenuName.Location = New System.Drawing.Point(184, 4)
        Me.Txt_MenuName.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_MenuName.Multiline = True
        Me.Txt_MenuName.Name = "Txt_MenuName"
        Me.Txt_MenuName.Size = New System.Drawing.Size(192, 31)
        Me.Txt_MenuName.TabIndex = 1
        '
        'Txt_PanelName
        '
        Me.Txt_PanelName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Txt_PanelName.Location = New System.Drawing.Point(51, 4)
        Me.Txt_PanelName.Margin = New System.Windows.Forms.Padding(4)
        Me.Txt_PanelName.Multiline = True
        Me.Txt_PanelName.Name = "Txt_PanelName"
        Me.Txt_PanelName.Size = New System.Drawing.Size(125, 31)
        Me.Txt_PanelName.TabIndex = 2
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
        Me.DataGridFilterExtender1.FilterTextVisible = False
        '
        'Frm_Search_and_Run_eCAAT_BI_TS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(871, 487)
        Me.Controls.Add(Me.Tbl_OuterPanel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Frm_Search_and_Run_eCAAT_BI_TS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Search and Run Functions"
        Me.Tbl_OuterPanel.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_Favourite.ResumeLayout(False)
        Me.Grp_Favourite.PerformLayout()
        CType(Me.Nup_NoOfRecords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.DGVResults1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.DataGridFilterExtender1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tbl_OuterPanel As TableLayoutPanel
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Rb_Recently As RadioButton
    Friend WithEvents Lbl_SearchType As Label
    Friend WithEvents Rb_Frequent As RadioButton
    Friend WithEvents RB_Functions As RadioButton
    Friend WithEvents DataGridFilterExtender1 As GridViewExtensions.DataGridFilterExtender
    Friend WithEvents DGVResults As MyDataGridViewResults.MyDataGridViewResults
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Btn_Run As Button
    Friend WithEvents Nup_NoOfRecords As NumericUpDown
    Friend WithEvents Lbl_MnuName As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Txt_FunctionName As TextBox
    Friend WithEvents Txt_MenuName As TextBox
    Friend WithEvents Txt_PanelName As TextBox
    Friend WithEvents DGVResults1 As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents Rb_Favourite As RadioButton
    Friend WithEvents Btn_AddToFavourite As Button
    Friend WithEvents Grp_Favourite As GroupBox
    Friend WithEvents Rb_ViewFavourite As RadioButton
    Friend WithEvents Rb_AddFavourite As RadioButton
End Class
