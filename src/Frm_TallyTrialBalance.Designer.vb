<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TallyTrialBalance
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TallyTrialBalance))
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControl1 = New System.Windows.Forms.CustomTabControl()
        Me.Input = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Chk_ClsBalGrZero = New System.Windows.Forms.CheckBox()
        Me.Chk_ThisYearBalance = New System.Windows.Forms.CheckBox()
        Me.Chk_PrevYearBalance = New System.Windows.Forms.CheckBox()
        Me.Chk_ClosingBalance = New System.Windows.Forms.CheckBox()
        Me.Chk_OpeningBalance = New System.Windows.Forms.CheckBox()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Chk_Parent = New System.Windows.Forms.CheckBox()
        Me.Chk_LedgerName = New System.Windows.Forms.CheckBox()
        Me.Txt_StockInTrade = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Chk_StockInTrade = New System.Windows.Forms.CheckBox()
        Me.Chk_RemoveProfitLossAccount = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Input.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Width = 125
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 125
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Debit"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 125
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 107.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Btn_QuickTip, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdCancel, 3, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdHelp, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdOK, 2, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 458)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(683, 51)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(111, 4)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 43)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(580, 4)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(99, 43)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "&Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(4, 4)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(99, 43)
        Me.cmdHelp.TabIndex = 5
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdOK
        '
        Me.cmdOK.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(473, 4)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 43)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "O&K"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "Vch Number"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 125
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Vch TYpe"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Particulars"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Date"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 125
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Input)
        Me.TabControl1.DisplayStyle = System.Windows.Forms.TabStyle.IE8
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
        Me.TabControl1.Location = New System.Drawing.Point(4, 4)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(683, 446)
        Me.TabControl1.TabIndex = 4
        '
        'Input
        '
        Me.Input.AccessibleName = "tabCtrlClassifyInput"
        Me.Input.BackColor = System.Drawing.SystemColors.Control
        Me.Input.Controls.Add(Me.Label3)
        Me.Input.Controls.Add(Me.Chk_ClsBalGrZero)
        Me.Input.Controls.Add(Me.Chk_ThisYearBalance)
        Me.Input.Controls.Add(Me.Chk_PrevYearBalance)
        Me.Input.Controls.Add(Me.Chk_ClosingBalance)
        Me.Input.Controls.Add(Me.Chk_OpeningBalance)
        Me.Input.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Input.Controls.Add(Me.Chk_Parent)
        Me.Input.Controls.Add(Me.Chk_LedgerName)
        Me.Input.Controls.Add(Me.Txt_StockInTrade)
        Me.Input.Controls.Add(Me.Label1)
        Me.Input.Controls.Add(Me.Chk_StockInTrade)
        Me.Input.Controls.Add(Me.Chk_RemoveProfitLossAccount)
        Me.Input.Controls.Add(Me.Label2)
        Me.Input.Location = New System.Drawing.Point(4, 30)
        Me.Input.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Name = "Input"
        Me.Input.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Input.Size = New System.Drawing.Size(675, 412)
        Me.Input.TabIndex = 0
        Me.Input.Text = "Input"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label3.Location = New System.Drawing.Point(444, 340)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(93, 16)
        Me.Label3.TabIndex = 38
        Me.Label3.Text = "(CUSTOMIZE)"
        '
        'Chk_ClsBalGrZero
        '
        Me.Chk_ClsBalGrZero.AutoSize = True
        Me.Chk_ClsBalGrZero.Location = New System.Drawing.Point(255, 176)
        Me.Chk_ClsBalGrZero.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ClsBalGrZero.Name = "Chk_ClsBalGrZero"
        Me.Chk_ClsBalGrZero.Size = New System.Drawing.Size(90, 20)
        Me.Chk_ClsBalGrZero.TabIndex = 23
        Me.Chk_ClsBalGrZero.Text = "OB/CB > 0"
        Me.Chk_ClsBalGrZero.UseVisualStyleBackColor = True
        '
        'Chk_ThisYearBalance
        '
        Me.Chk_ThisYearBalance.AutoSize = True
        Me.Chk_ThisYearBalance.Location = New System.Drawing.Point(448, 116)
        Me.Chk_ThisYearBalance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ThisYearBalance.Name = "Chk_ThisYearBalance"
        Me.Chk_ThisYearBalance.Size = New System.Drawing.Size(140, 20)
        Me.Chk_ThisYearBalance.TabIndex = 22
        Me.Chk_ThisYearBalance.Text = "This Year Balance"
        Me.Chk_ThisYearBalance.UseVisualStyleBackColor = True
        '
        'Chk_PrevYearBalance
        '
        Me.Chk_PrevYearBalance.AutoSize = True
        Me.Chk_PrevYearBalance.Location = New System.Drawing.Point(53, 176)
        Me.Chk_PrevYearBalance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrevYearBalance.Name = "Chk_PrevYearBalance"
        Me.Chk_PrevYearBalance.Size = New System.Drawing.Size(167, 20)
        Me.Chk_PrevYearBalance.TabIndex = 21
        Me.Chk_PrevYearBalance.Text = "Previous Year Balance"
        Me.Chk_PrevYearBalance.UseVisualStyleBackColor = True
        '
        'Chk_ClosingBalance
        '
        Me.Chk_ClosingBalance.AutoSize = True
        Me.Chk_ClosingBalance.Checked = True
        Me.Chk_ClosingBalance.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_ClosingBalance.Enabled = False
        Me.Chk_ClosingBalance.Location = New System.Drawing.Point(255, 116)
        Me.Chk_ClosingBalance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ClosingBalance.Name = "Chk_ClosingBalance"
        Me.Chk_ClosingBalance.Size = New System.Drawing.Size(127, 20)
        Me.Chk_ClosingBalance.TabIndex = 20
        Me.Chk_ClosingBalance.Text = "Closing Balance"
        Me.Chk_ClosingBalance.UseVisualStyleBackColor = True
        '
        'Chk_OpeningBalance
        '
        Me.Chk_OpeningBalance.AutoSize = True
        Me.Chk_OpeningBalance.Checked = True
        Me.Chk_OpeningBalance.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_OpeningBalance.Enabled = False
        Me.Chk_OpeningBalance.Location = New System.Drawing.Point(53, 116)
        Me.Chk_OpeningBalance.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_OpeningBalance.Name = "Chk_OpeningBalance"
        Me.Chk_OpeningBalance.Size = New System.Drawing.Size(133, 20)
        Me.Chk_OpeningBalance.TabIndex = 19
        Me.Chk_OpeningBalance.Text = "Opening Balance"
        Me.Chk_OpeningBalance.UseVisualStyleBackColor = True
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Checked = True
        Me.Chk_PrimaryGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_PrimaryGroup.Enabled = False
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(448, 58)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(115, 20)
        Me.Chk_PrimaryGroup.TabIndex = 18
        Me.Chk_PrimaryGroup.Text = "Primary Group"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Chk_Parent
        '
        Me.Chk_Parent.AutoSize = True
        Me.Chk_Parent.Checked = True
        Me.Chk_Parent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_Parent.Enabled = False
        Me.Chk_Parent.Location = New System.Drawing.Point(255, 58)
        Me.Chk_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Parent.Name = "Chk_Parent"
        Me.Chk_Parent.Size = New System.Drawing.Size(108, 20)
        Me.Chk_Parent.TabIndex = 17
        Me.Chk_Parent.Text = "Parent Name"
        Me.Chk_Parent.UseVisualStyleBackColor = True
        '
        'Chk_LedgerName
        '
        Me.Chk_LedgerName.AutoSize = True
        Me.Chk_LedgerName.Checked = True
        Me.Chk_LedgerName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_LedgerName.Enabled = False
        Me.Chk_LedgerName.Location = New System.Drawing.Point(53, 58)
        Me.Chk_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_LedgerName.Name = "Chk_LedgerName"
        Me.Chk_LedgerName.Size = New System.Drawing.Size(112, 20)
        Me.Chk_LedgerName.TabIndex = 16
        Me.Chk_LedgerName.Text = "Ledger Name"
        Me.Chk_LedgerName.UseVisualStyleBackColor = True
        '
        'Txt_StockInTrade
        '
        Me.Txt_StockInTrade.Location = New System.Drawing.Point(284, 331)
        Me.Txt_StockInTrade.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_StockInTrade.Name = "Txt_StockInTrade"
        Me.Txt_StockInTrade.Size = New System.Drawing.Size(132, 22)
        Me.Txt_StockInTrade.TabIndex = 15
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(17, 231)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(312, 17)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Select the options (Enter Details for TB to tally) :"
        '
        'Chk_StockInTrade
        '
        Me.Chk_StockInTrade.AutoSize = True
        Me.Chk_StockInTrade.Location = New System.Drawing.Point(53, 334)
        Me.Chk_StockInTrade.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_StockInTrade.Name = "Chk_StockInTrade"
        Me.Chk_StockInTrade.Size = New System.Drawing.Size(186, 20)
        Me.Chk_StockInTrade.TabIndex = 13
        Me.Chk_StockInTrade.Text = "Stock-in-Trade (Opening) :"
        Me.Chk_StockInTrade.UseVisualStyleBackColor = True
        '
        'Chk_RemoveProfitLossAccount
        '
        Me.Chk_RemoveProfitLossAccount.AutoSize = True
        Me.Chk_RemoveProfitLossAccount.Location = New System.Drawing.Point(53, 276)
        Me.Chk_RemoveProfitLossAccount.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_RemoveProfitLossAccount.Name = "Chk_RemoveProfitLossAccount"
        Me.Chk_RemoveProfitLossAccount.Size = New System.Drawing.Size(230, 20)
        Me.Chk_RemoveProfitLossAccount.TabIndex = 12
        Me.Chk_RemoveProfitLossAccount.Text = "Remove Profit/Loss Account (Net)"
        Me.Chk_RemoveProfitLossAccount.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 18)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(162, 16)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Select the Fields to Show :"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TabControl1, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(691, 513)
        Me.TableLayoutPanel1.TabIndex = 10
        '
        'Frm_TallyTrialBalance
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(691, 513)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "Frm_TallyTrialBalance"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tally - Trial Balance (Closing)"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Input.ResumeLayout(False)
        Me.Input.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents Chk_StockInTrade As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_RemoveProfitLossAccount As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Txt_StockInTrade As System.Windows.Forms.TextBox
    Friend WithEvents Chk_ThisYearBalance As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PrevYearBalance As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ClosingBalance As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_OpeningBalance As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Parent As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_LedgerName As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_ClsBalGrZero As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
End Class
