Partial Class Frm_SpecificRevenueLedgers
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_SpecificRevenueLedgers))
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Cb_PrimaryGroupList = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Chk_PrimaryGroup = New System.Windows.Forms.CheckBox()
        Me.Rb_Containing = New System.Windows.Forms.RadioButton()
        Me.Rb_Parent = New System.Windows.Forms.RadioButton()
        Me.Rb_Ledger = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Chk_GrpSelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Grpledger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LoadGroup = New System.Windows.Forms.ComboBox()
        Me.Chk_Containing = New System.Windows.Forms.CheckedListBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_Con_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Grp_Equal = New System.Windows.Forms.GroupBox()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_SelectLedger = New System.Windows.Forms.CheckedListBox()
        Me.Cbo_LedgerName = New System.Windows.Forms.ComboBox()
        Me.Btn_LoadLedger = New System.Windows.Forms.Button()
        Me.Txt_Containing = New System.Windows.Forms.TextBox()
        Me.Grp_Grouped = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_ShowOpBal = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowClBal = New System.Windows.Forms.CheckBox()
        Me.Chk_ShowTrans = New System.Windows.Forms.CheckBox()
        Me.Grp_SelectBy = New System.Windows.Forms.GroupBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Grp_Containing = New System.Windows.Forms.GroupBox()
        Me.Grp_Equal.SuspendLayout()
        Me.Grp_Grouped.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Grp_SelectBy.SuspendLayout()
        Me.Grp_Containing.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(119, 496)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 28)
        Me.Btn_QuickTip.TabIndex = 126
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Cb_PrimaryGroupList
        '
        Me.Cb_PrimaryGroupList.Enabled = False
        Me.Cb_PrimaryGroupList.FormattingEnabled = True
        Me.Cb_PrimaryGroupList.Location = New System.Drawing.Point(212, 22)
        Me.Cb_PrimaryGroupList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cb_PrimaryGroupList.Name = "Cb_PrimaryGroupList"
        Me.Cb_PrimaryGroupList.Size = New System.Drawing.Size(233, 24)
        Me.Cb_PrimaryGroupList.TabIndex = 79
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.ForeColor = System.Drawing.Color.Blue
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(11, 59)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 118
        Me.Label4.Text = "STEP 2:"
        '
        'Chk_PrimaryGroup
        '
        Me.Chk_PrimaryGroup.AutoSize = True
        Me.Chk_PrimaryGroup.Location = New System.Drawing.Point(84, 22)
        Me.Chk_PrimaryGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_PrimaryGroup.Name = "Chk_PrimaryGroup"
        Me.Chk_PrimaryGroup.Size = New System.Drawing.Size(115, 20)
        Me.Chk_PrimaryGroup.TabIndex = 78
        Me.Chk_PrimaryGroup.Text = "Primary Group"
        Me.Chk_PrimaryGroup.UseVisualStyleBackColor = True
        '
        'Rb_Containing
        '
        Me.Rb_Containing.AutoSize = True
        Me.Rb_Containing.Location = New System.Drawing.Point(335, 58)
        Me.Rb_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Containing.Name = "Rb_Containing"
        Me.Rb_Containing.Size = New System.Drawing.Size(80, 20)
        Me.Rb_Containing.TabIndex = 77
        Me.Rb_Containing.TabStop = True
        Me.Rb_Containing.Text = "Contains"
        Me.Rb_Containing.UseVisualStyleBackColor = True
        '
        'Rb_Parent
        '
        Me.Rb_Parent.AutoSize = True
        Me.Rb_Parent.Location = New System.Drawing.Point(84, 58)
        Me.Rb_Parent.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Parent.Name = "Rb_Parent"
        Me.Rb_Parent.Size = New System.Drawing.Size(67, 20)
        Me.Rb_Parent.TabIndex = 76
        Me.Rb_Parent.Text = "Parent"
        Me.Rb_Parent.UseVisualStyleBackColor = True
        '
        'Rb_Ledger
        '
        Me.Rb_Ledger.AutoSize = True
        Me.Rb_Ledger.Location = New System.Drawing.Point(203, 58)
        Me.Rb_Ledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Rb_Ledger.Name = "Rb_Ledger"
        Me.Rb_Ledger.Size = New System.Drawing.Size(78, 20)
        Me.Rb_Ledger.TabIndex = 75
        Me.Rb_Ledger.Text = "Ledgers"
        Me.Rb_Ledger.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Blue
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(11, 25)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 119
        Me.Label5.Text = "STEP 3:"
        '
        'Chk_GrpSelectAll
        '
        Me.Chk_GrpSelectAll.AutoSize = True
        Me.Chk_GrpSelectAll.Location = New System.Drawing.Point(84, 257)
        Me.Chk_GrpSelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_GrpSelectAll.Name = "Chk_GrpSelectAll"
        Me.Chk_GrpSelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_GrpSelectAll.TabIndex = 76
        Me.Chk_GrpSelectAll.Text = "Select All"
        Me.Chk_GrpSelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Grpledger
        '
        Me.Chk_Grpledger.CheckOnClick = True
        Me.Chk_Grpledger.FormattingEnabled = True
        Me.Chk_Grpledger.Location = New System.Drawing.Point(84, 26)
        Me.Chk_Grpledger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Grpledger.Name = "Chk_Grpledger"
        Me.Chk_Grpledger.Size = New System.Drawing.Size(315, 225)
        Me.Chk_Grpledger.TabIndex = 75
        '
        'Cbo_LoadGroup
        '
        Me.Cbo_LoadGroup.FormattingEnabled = True
        Me.Cbo_LoadGroup.Location = New System.Drawing.Point(29, 210)
        Me.Cbo_LoadGroup.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LoadGroup.Name = "Cbo_LoadGroup"
        Me.Cbo_LoadGroup.Size = New System.Drawing.Size(45, 24)
        Me.Cbo_LoadGroup.TabIndex = 71
        Me.Cbo_LoadGroup.Visible = False
        '
        'Chk_Containing
        '
        Me.Chk_Containing.CheckOnClick = True
        Me.Chk_Containing.FormattingEnabled = True
        Me.Chk_Containing.Location = New System.Drawing.Point(84, 57)
        Me.Chk_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Containing.Name = "Chk_Containing"
        Me.Chk_Containing.Size = New System.Drawing.Size(315, 174)
        Me.Chk_Containing.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(11, 22)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 117
        Me.Label2.Text = "STEP 1:"
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(364, 496)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Cancel.TabIndex = 125
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_Con_SelectAll
        '
        Me.Chk_Con_SelectAll.AutoSize = True
        Me.Chk_Con_SelectAll.Location = New System.Drawing.Point(84, 270)
        Me.Chk_Con_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_Con_SelectAll.Name = "Chk_Con_SelectAll"
        Me.Chk_Con_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_Con_SelectAll.TabIndex = 1
        Me.Chk_Con_SelectAll.Text = "Select All"
        Me.Chk_Con_SelectAll.UseVisualStyleBackColor = True
        '
        'Grp_Equal
        '
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectAll)
        Me.Grp_Equal.Controls.Add(Me.Chk_SelectLedger)
        Me.Grp_Equal.Controls.Add(Me.Cbo_LedgerName)
        Me.Grp_Equal.Location = New System.Drawing.Point(11, 105)
        Me.Grp_Equal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal.Name = "Grp_Equal"
        Me.Grp_Equal.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Equal.Size = New System.Drawing.Size(453, 298)
        Me.Grp_Equal.TabIndex = 118
        Me.Grp_Equal.TabStop = False
        Me.Grp_Equal.Text = "Ledger :"
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(84, 265)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 54
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_SelectLedger
        '
        Me.Chk_SelectLedger.CheckOnClick = True
        Me.Chk_SelectLedger.FormattingEnabled = True
        Me.Chk_SelectLedger.Location = New System.Drawing.Point(84, 52)
        Me.Chk_SelectLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_SelectLedger.Name = "Chk_SelectLedger"
        Me.Chk_SelectLedger.Size = New System.Drawing.Size(315, 174)
        Me.Chk_SelectLedger.TabIndex = 53
        '
        'Cbo_LedgerName
        '
        Me.Cbo_LedgerName.FormattingEnabled = True
        Me.Cbo_LedgerName.Location = New System.Drawing.Point(84, 22)
        Me.Cbo_LedgerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Cbo_LedgerName.Name = "Cbo_LedgerName"
        Me.Cbo_LedgerName.Size = New System.Drawing.Size(315, 24)
        Me.Cbo_LedgerName.TabIndex = 52
        '
        'Btn_LoadLedger
        '
        Me.Btn_LoadLedger.Location = New System.Drawing.Point(319, 26)
        Me.Btn_LoadLedger.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_LoadLedger.Name = "Btn_LoadLedger"
        Me.Btn_LoadLedger.Size = New System.Drawing.Size(81, 28)
        Me.Btn_LoadLedger.TabIndex = 3
        Me.Btn_LoadLedger.Text = "Show"
        Me.Btn_LoadLedger.UseVisualStyleBackColor = True
        '
        'Txt_Containing
        '
        Me.Txt_Containing.Location = New System.Drawing.Point(84, 28)
        Me.Txt_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Txt_Containing.Name = "Txt_Containing"
        Me.Txt_Containing.Size = New System.Drawing.Size(225, 22)
        Me.Txt_Containing.TabIndex = 2
        '
        'Grp_Grouped
        '
        Me.Grp_Grouped.Controls.Add(Me.Label5)
        Me.Grp_Grouped.Controls.Add(Me.Chk_GrpSelectAll)
        Me.Grp_Grouped.Controls.Add(Me.Chk_Grpledger)
        Me.Grp_Grouped.Controls.Add(Me.Cbo_LoadGroup)
        Me.Grp_Grouped.Location = New System.Drawing.Point(11, 102)
        Me.Grp_Grouped.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Grouped.Name = "Grp_Grouped"
        Me.Grp_Grouped.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Grouped.Size = New System.Drawing.Size(453, 299)
        Me.Grp_Grouped.TabIndex = 119
        Me.Grp_Grouped.TabStop = False
        Me.Grp_Grouped.Text = "Parent :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_ShowOpBal)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowClBal)
        Me.GroupBox2.Controls.Add(Me.Chk_ShowTrans)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 410)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GroupBox2.Size = New System.Drawing.Size(453, 81)
        Me.GroupBox2.TabIndex = 122
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Show :"
        '
        'Chk_ShowOpBal
        '
        Me.Chk_ShowOpBal.AutoSize = True
        Me.Chk_ShowOpBal.Checked = True
        Me.Chk_ShowOpBal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_ShowOpBal.Location = New System.Drawing.Point(64, 25)
        Me.Chk_ShowOpBal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowOpBal.Name = "Chk_ShowOpBal"
        Me.Chk_ShowOpBal.Size = New System.Drawing.Size(133, 20)
        Me.Chk_ShowOpBal.TabIndex = 16
        Me.Chk_ShowOpBal.Text = "Opening Balance"
        Me.Chk_ShowOpBal.UseVisualStyleBackColor = True
        '
        'Chk_ShowClBal
        '
        Me.Chk_ShowClBal.AutoSize = True
        Me.Chk_ShowClBal.Checked = True
        Me.Chk_ShowClBal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_ShowClBal.Location = New System.Drawing.Point(241, 25)
        Me.Chk_ShowClBal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowClBal.Name = "Chk_ShowClBal"
        Me.Chk_ShowClBal.Size = New System.Drawing.Size(127, 20)
        Me.Chk_ShowClBal.TabIndex = 17
        Me.Chk_ShowClBal.Text = "Closing Balance"
        Me.Chk_ShowClBal.UseVisualStyleBackColor = True
        '
        'Chk_ShowTrans
        '
        Me.Chk_ShowTrans.AutoSize = True
        Me.Chk_ShowTrans.Location = New System.Drawing.Point(64, 53)
        Me.Chk_ShowTrans.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Chk_ShowTrans.Name = "Chk_ShowTrans"
        Me.Chk_ShowTrans.Size = New System.Drawing.Size(107, 20)
        Me.Chk_ShowTrans.TabIndex = 18
        Me.Chk_ShowTrans.Text = "Transactions"
        Me.Chk_ShowTrans.UseVisualStyleBackColor = True
        Me.Chk_ShowTrans.Visible = False
        '
        'Grp_SelectBy
        '
        Me.Grp_SelectBy.Controls.Add(Me.Cb_PrimaryGroupList)
        Me.Grp_SelectBy.Controls.Add(Me.Label4)
        Me.Grp_SelectBy.Controls.Add(Me.Chk_PrimaryGroup)
        Me.Grp_SelectBy.Controls.Add(Me.Label2)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Containing)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Parent)
        Me.Grp_SelectBy.Controls.Add(Me.Rb_Ledger)
        Me.Grp_SelectBy.Location = New System.Drawing.Point(11, 9)
        Me.Grp_SelectBy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectBy.Name = "Grp_SelectBy"
        Me.Grp_SelectBy.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_SelectBy.Size = New System.Drawing.Size(453, 89)
        Me.Grp_SelectBy.TabIndex = 120
        Me.Grp_SelectBy.TabStop = False
        Me.Grp_SelectBy.Text = "Select By :"
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(11, 496)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Help.TabIndex = 123
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(256, 496)
        Me.Btn_OK.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(100, 28)
        Me.Btn_OK.TabIndex = 124
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Grp_Containing
        '
        Me.Grp_Containing.Controls.Add(Me.Btn_LoadLedger)
        Me.Grp_Containing.Controls.Add(Me.Txt_Containing)
        Me.Grp_Containing.Controls.Add(Me.Chk_Con_SelectAll)
        Me.Grp_Containing.Controls.Add(Me.Chk_Containing)
        Me.Grp_Containing.Location = New System.Drawing.Point(11, 103)
        Me.Grp_Containing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Containing.Name = "Grp_Containing"
        Me.Grp_Containing.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Grp_Containing.Size = New System.Drawing.Size(453, 299)
        Me.Grp_Containing.TabIndex = 121
        Me.Grp_Containing.TabStop = False
        Me.Grp_Containing.Text = "Containing :"
        '
        'Frm_SpecificRevenueLedgers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(471, 531)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Grp_SelectBy)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Grp_Equal)
        Me.Controls.Add(Me.Grp_Grouped)
        Me.Controls.Add(Me.Grp_Containing)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.Name = "Frm_SpecificRevenueLedgers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Specific Revenue Ledgers"
        Me.Grp_Equal.ResumeLayout(False)
        Me.Grp_Equal.PerformLayout()
        Me.Grp_Grouped.ResumeLayout(False)
        Me.Grp_Grouped.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Grp_SelectBy.ResumeLayout(False)
        Me.Grp_SelectBy.PerformLayout()
        Me.Grp_Containing.ResumeLayout(False)
        Me.Grp_Containing.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Cb_PrimaryGroupList As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Chk_PrimaryGroup As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_Containing As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Parent As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Ledger As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Chk_GrpSelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Grpledger As System.Windows.Forms.CheckedListBox
    Friend WithEvents Cbo_LoadGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Chk_Containing As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Chk_Con_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents Grp_Equal As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_SelectAll As System.Windows.Forms.CheckBox
End Class
