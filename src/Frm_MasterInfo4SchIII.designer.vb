Partial Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    'REMARKS: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_MasterInfo4SchIII))
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chk_CompanyFeatures = New System.Windows.Forms.CheckBox()
        Me.Chk_CompanyInfo = New System.Windows.Forms.CheckBox()
        Me.Chk_StatutoryInfo = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Chk_Acc_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.Btn_OK = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_Ledgers = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_Groups = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_Voucher = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_ExpenseLedgers = New System.Windows.Forms.CheckBox()
        Me.Chk_Acc_GroupSummary = New System.Windows.Forms.CheckBox()
        Me.Chk_GST_RelatedLedgers = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Chk_GeneralInfo_SelectAll = New System.Windows.Forms.CheckBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_VchType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_LedgerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Date = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dgv_Display = New System.Windows.Forms.DataGridView()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Narration"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Party Ledger Name"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Credit"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "ClBal Cr"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "ClBal Dr"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Tr_Credit"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 150
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Tr_Debit"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 350
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "AccName"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'Chk_CompanyFeatures
        '
        Me.Chk_CompanyFeatures.AutoSize = True
        Me.Chk_CompanyFeatures.Location = New System.Drawing.Point(193, 26)
        Me.Chk_CompanyFeatures.Name = "Chk_CompanyFeatures"
        Me.Chk_CompanyFeatures.Size = New System.Drawing.Size(114, 17)
        Me.Chk_CompanyFeatures.TabIndex = 2
        Me.Chk_CompanyFeatures.Text = "Company Features"
        Me.Chk_CompanyFeatures.UseVisualStyleBackColor = True
        '
        'Chk_CompanyInfo
        '
        Me.Chk_CompanyInfo.AutoSize = True
        Me.Chk_CompanyInfo.Location = New System.Drawing.Point(55, 26)
        Me.Chk_CompanyInfo.Name = "Chk_CompanyInfo"
        Me.Chk_CompanyInfo.Size = New System.Drawing.Size(91, 17)
        Me.Chk_CompanyInfo.TabIndex = 1
        Me.Chk_CompanyInfo.Text = "Company Info"
        Me.Chk_CompanyInfo.UseVisualStyleBackColor = True
        '
        'Chk_StatutoryInfo
        '
        Me.Chk_StatutoryInfo.AutoSize = True
        Me.Chk_StatutoryInfo.Location = New System.Drawing.Point(332, 26)
        Me.Chk_StatutoryInfo.Name = "Chk_StatutoryInfo"
        Me.Chk_StatutoryInfo.Size = New System.Drawing.Size(89, 17)
        Me.Chk_StatutoryInfo.TabIndex = 6
        Me.Chk_StatutoryInfo.Text = "Statutory Info"
        Me.Chk_StatutoryInfo.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_StatutoryInfo)
        Me.GroupBox2.Controls.Add(Me.Chk_CompanyInfo)
        Me.GroupBox2.Controls.Add(Me.Chk_CompanyFeatures)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(468, 60)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "General Info"
        '
        'Chk_Acc_SelectAll
        '
        Me.Chk_Acc_SelectAll.AutoSize = True
        Me.Chk_Acc_SelectAll.Location = New System.Drawing.Point(487, 103)
        Me.Chk_Acc_SelectAll.Name = "Chk_Acc_SelectAll"
        Me.Chk_Acc_SelectAll.Size = New System.Drawing.Size(15, 14)
        Me.Chk_Acc_SelectAll.TabIndex = 52
        Me.Chk_Acc_SelectAll.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(90, 201)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(75, 25)
        Me.Btn_QuickTip.TabIndex = 51
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'Btn_OK
        '
        Me.Btn_OK.Location = New System.Drawing.Point(321, 201)
        Me.Btn_OK.Name = "Btn_OK"
        Me.Btn_OK.Size = New System.Drawing.Size(75, 25)
        Me.Btn_OK.TabIndex = 45
        Me.Btn_OK.Text = "OK"
        Me.Btn_OK.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(402, 201)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Cancel.TabIndex = 46
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(9, 169)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(83, 17)
        Me.Chk_IndexSheet.TabIndex = 14
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(9, 201)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Help.TabIndex = 47
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(114, 169)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(70, 17)
        Me.Chk_SelectAll.TabIndex = 7
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_Acc_Ledgers
        '
        Me.Chk_Acc_Ledgers.AutoSize = True
        Me.Chk_Acc_Ledgers.Location = New System.Drawing.Point(55, 23)
        Me.Chk_Acc_Ledgers.Name = "Chk_Acc_Ledgers"
        Me.Chk_Acc_Ledgers.Size = New System.Drawing.Size(97, 17)
        Me.Chk_Acc_Ledgers.TabIndex = 0
        Me.Chk_Acc_Ledgers.Text = "List Of Ledgers"
        Me.Chk_Acc_Ledgers.UseVisualStyleBackColor = True
        '
        'Chk_Acc_Groups
        '
        Me.Chk_Acc_Groups.AutoSize = True
        Me.Chk_Acc_Groups.Location = New System.Drawing.Point(193, 23)
        Me.Chk_Acc_Groups.Name = "Chk_Acc_Groups"
        Me.Chk_Acc_Groups.Size = New System.Drawing.Size(96, 17)
        Me.Chk_Acc_Groups.TabIndex = 1
        Me.Chk_Acc_Groups.Text = "Ledger Groups"
        Me.Chk_Acc_Groups.UseVisualStyleBackColor = True
        '
        'Chk_Acc_Voucher
        '
        Me.Chk_Acc_Voucher.AutoSize = True
        Me.Chk_Acc_Voucher.Location = New System.Drawing.Point(332, 23)
        Me.Chk_Acc_Voucher.Name = "Chk_Acc_Voucher"
        Me.Chk_Acc_Voucher.Size = New System.Drawing.Size(98, 17)
        Me.Chk_Acc_Voucher.TabIndex = 2
        Me.Chk_Acc_Voucher.Text = "Voucher Types"
        Me.Chk_Acc_Voucher.UseVisualStyleBackColor = True
        '
        'Chk_Acc_ExpenseLedgers
        '
        Me.Chk_Acc_ExpenseLedgers.AutoSize = True
        Me.Chk_Acc_ExpenseLedgers.Location = New System.Drawing.Point(193, 50)
        Me.Chk_Acc_ExpenseLedgers.Name = "Chk_Acc_ExpenseLedgers"
        Me.Chk_Acc_ExpenseLedgers.Size = New System.Drawing.Size(108, 17)
        Me.Chk_Acc_ExpenseLedgers.TabIndex = 16
        Me.Chk_Acc_ExpenseLedgers.Text = "Expense Ledgers"
        Me.Chk_Acc_ExpenseLedgers.UseVisualStyleBackColor = True
        '
        'Chk_Acc_GroupSummary
        '
        Me.Chk_Acc_GroupSummary.AutoSize = True
        Me.Chk_Acc_GroupSummary.Location = New System.Drawing.Point(55, 50)
        Me.Chk_Acc_GroupSummary.Name = "Chk_Acc_GroupSummary"
        Me.Chk_Acc_GroupSummary.Size = New System.Drawing.Size(88, 17)
        Me.Chk_Acc_GroupSummary.TabIndex = 15
        Me.Chk_Acc_GroupSummary.Text = "Group Config"
        Me.Chk_Acc_GroupSummary.UseVisualStyleBackColor = True
        '
        'Chk_GST_RelatedLedgers
        '
        Me.Chk_GST_RelatedLedgers.AutoSize = True
        Me.Chk_GST_RelatedLedgers.Location = New System.Drawing.Point(332, 50)
        Me.Chk_GST_RelatedLedgers.Name = "Chk_GST_RelatedLedgers"
        Me.Chk_GST_RelatedLedgers.Size = New System.Drawing.Size(129, 17)
        Me.Chk_GST_RelatedLedgers.TabIndex = 17
        Me.Chk_GST_RelatedLedgers.Text = "GST Related Ledgers"
        Me.Chk_GST_RelatedLedgers.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_GST_RelatedLedgers)
        Me.GroupBox1.Controls.Add(Me.Chk_Acc_GroupSummary)
        Me.GroupBox1.Controls.Add(Me.Chk_Acc_ExpenseLedgers)
        Me.GroupBox1.Controls.Add(Me.Chk_Acc_Voucher)
        Me.GroupBox1.Controls.Add(Me.Chk_Acc_Groups)
        Me.GroupBox1.Controls.Add(Me.Chk_Acc_Ledgers)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 79)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(468, 84)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Accounting :"
        '
        'Chk_GeneralInfo_SelectAll
        '
        Me.Chk_GeneralInfo_SelectAll.AutoSize = True
        Me.Chk_GeneralInfo_SelectAll.Location = New System.Drawing.Point(487, 36)
        Me.Chk_GeneralInfo_SelectAll.Name = "Chk_GeneralInfo_SelectAll"
        Me.Chk_GeneralInfo_SelectAll.Size = New System.Drawing.Size(15, 14)
        Me.Chk_GeneralInfo_SelectAll.TabIndex = 53
        Me.Chk_GeneralInfo_SelectAll.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(426, 169)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(51, 23)
        Me.DataGridView1.TabIndex = 54
        Me.DataGridView1.Visible = False
        '
        'Column14
        '
        Me.Column14.HeaderText = "Provide LUT/Bond details?"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        '
        'Column13
        '
        Me.Column13.HeaderText = "Enable GST Classifications?"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        '
        'Column12
        '
        Me.Column12.HeaderText = "Set/alter GST rate details?"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        '
        'Column10
        '
        Me.Column10.HeaderText = "Enable tax liability on reverse charge?"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        '
        'Column9
        '
        Me.Column9.HeaderText = "Enable tax liability on advance receipts?"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        '
        'Column8
        '
        Me.Column8.HeaderText = "Goods Shipped From:"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        '
        'Column7
        '
        Me.Column7.HeaderText = "e-Way Bill applicable for intrastate ?"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        '
        'Column6
        '
        Me.Column6.HeaderText = "Threshold limit includes:"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        '
        'Column11
        '
        Me.Column11.HeaderText = "e-Way Bill threshold:"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'Column5
        '
        Me.Column5.HeaderText = "e-Way Bill applicable from:"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'Column4
        '
        Me.Column4.HeaderText = "e-Way Bill applicable?"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        '
        'Column3
        '
        Me.Column3.HeaderText = "Periodicity of GSTR1"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        '
        'Column2
        '
        Me.Column2.HeaderText = "Applicable from"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        '
        'Column1
        '
        Me.Column1.HeaderText = "GSTIN/UIN"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        '
        'Col_VchType
        '
        Me.Col_VchType.HeaderText = "Assessee of Other Territory?"
        Me.Col_VchType.Name = "Col_VchType"
        Me.Col_VchType.ReadOnly = True
        '
        'Col_LedgerName
        '
        Me.Col_LedgerName.HeaderText = "Registration type"
        Me.Col_LedgerName.Name = "Col_LedgerName"
        Me.Col_LedgerName.ReadOnly = True
        '
        'Col_Date
        '
        Me.Col_Date.HeaderText = "State"
        Me.Col_Date.Name = "Col_Date"
        Me.Col_Date.ReadOnly = True
        '
        'Dgv_Display
        '
        Me.Dgv_Display.AllowUserToAddRows = False
        Me.Dgv_Display.AllowUserToDeleteRows = False
        Me.Dgv_Display.BackgroundColor = System.Drawing.Color.White
        Me.Dgv_Display.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Display.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Date, Me.Col_LedgerName, Me.Col_VchType, Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5, Me.Column11, Me.Column6, Me.Column7, Me.Column8, Me.Column9, Me.Column10, Me.Column12, Me.Column13, Me.Column14})
        Me.Dgv_Display.GridColor = System.Drawing.Color.Gray
        Me.Dgv_Display.Location = New System.Drawing.Point(358, 169)
        Me.Dgv_Display.Name = "Dgv_Display"
        Me.Dgv_Display.ReadOnly = True
        Me.Dgv_Display.Size = New System.Drawing.Size(62, 23)
        Me.Dgv_Display.TabIndex = 55
        Me.Dgv_Display.Visible = False
        '
        'Frm_MasterInfo4SchIII
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(514, 231)
        Me.Controls.Add(Me.Dgv_Display)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Chk_GeneralInfo_SelectAll)
        Me.Controls.Add(Me.Chk_Acc_SelectAll)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_OK)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_MasterInfo4SchIII"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Master Info"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv_Display, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents Chk_CompanyFeatures As CheckBox
    Friend WithEvents Chk_CompanyInfo As CheckBox
    Friend WithEvents Chk_StatutoryInfo As CheckBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Chk_Acc_SelectAll As CheckBox
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents Btn_OK As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents Chk_IndexSheet As CheckBox
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Chk_SelectAll As CheckBox
End Class
