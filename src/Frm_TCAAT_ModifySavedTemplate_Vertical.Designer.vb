<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_TCAAT_ModifySavedTemplate_Vertical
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_TCAAT_ModifySavedTemplate_Vertical))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Btn_Previous = New System.Windows.Forms.Button()
        Me.Btn_Next = New System.Windows.Forms.Button()
        Me.Btn_Edit = New System.Windows.Forms.Button()
        Me.Btn_Modify = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Txt_TblNo = New System.Windows.Forms.TextBox()
        Me.Txt_TblName = New System.Windows.Forms.TextBox()
        Me.Txt_ActualtblName = New System.Windows.Forms.TextBox()
        Me.Lbl_FunctionName = New System.Windows.Forms.Label()
        Me.Lbl_CompanyName = New System.Windows.Forms.Label()
        Me.Lbl_QueryOrSOAP = New System.Windows.Forms.Label()
        Me.Lbl_Condition = New System.Windows.Forms.Label()
        Me.Lbl_CheckOption = New System.Windows.Forms.Label()
        Me.Lbl_MonthWise = New System.Windows.Forms.Label()
        Me.Lbl_IncrementValue = New System.Windows.Forms.Label()
        Me.Lbl_VchType = New System.Windows.Forms.Label()
        Me.Lbl_TaskDate = New System.Windows.Forms.Label()
        Me.Lbl_StartDate = New System.Windows.Forms.Label()
        Me.Lbl_Enddate = New System.Windows.Forms.Label()
        Me.Lbl_CompanyNo = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Txt_TemplateName = New System.Windows.Forms.TextBox()
        Me.Txt_Taskdate = New System.Windows.Forms.TextBox()
        Me.Txt_Incval = New System.Windows.Forms.TextBox()
        Me.Cbo_CompanyName = New System.Windows.Forms.ComboBox()
        Me.Txt_FunctionName = New System.Windows.Forms.TextBox()
        Me.Txt_Condition = New System.Windows.Forms.TextBox()
        Me.Txt_CheckOption = New System.Windows.Forms.TextBox()
        Me.Txt_MonthWise = New System.Windows.Forms.TextBox()
        Me.Txt_VchType = New System.Windows.Forms.TextBox()
        Me.Txt_StartDate = New System.Windows.Forms.TextBox()
        Me.Txt_EndDate = New System.Windows.Forms.TextBox()
        Me.Cbo_CompanyNo = New System.Windows.Forms.ComboBox()
        Me.RTxt_QuerySOAP = New System.Windows.Forms.RichTextBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RTxt_QuerySOAP)
        Me.GroupBox1.Controls.Add(Me.Cbo_CompanyNo)
        Me.GroupBox1.Controls.Add(Me.Txt_EndDate)
        Me.GroupBox1.Controls.Add(Me.Txt_StartDate)
        Me.GroupBox1.Controls.Add(Me.Txt_VchType)
        Me.GroupBox1.Controls.Add(Me.Txt_MonthWise)
        Me.GroupBox1.Controls.Add(Me.Txt_CheckOption)
        Me.GroupBox1.Controls.Add(Me.Txt_Condition)
        Me.GroupBox1.Controls.Add(Me.Txt_FunctionName)
        Me.GroupBox1.Controls.Add(Me.Cbo_CompanyName)
        Me.GroupBox1.Controls.Add(Me.Txt_Incval)
        Me.GroupBox1.Controls.Add(Me.Txt_Taskdate)
        Me.GroupBox1.Controls.Add(Me.Txt_TemplateName)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Lbl_CompanyNo)
        Me.GroupBox1.Controls.Add(Me.Lbl_Enddate)
        Me.GroupBox1.Controls.Add(Me.Lbl_StartDate)
        Me.GroupBox1.Controls.Add(Me.Lbl_TaskDate)
        Me.GroupBox1.Controls.Add(Me.Lbl_VchType)
        Me.GroupBox1.Controls.Add(Me.Lbl_IncrementValue)
        Me.GroupBox1.Controls.Add(Me.Lbl_MonthWise)
        Me.GroupBox1.Controls.Add(Me.Lbl_CheckOption)
        Me.GroupBox1.Controls.Add(Me.Lbl_Condition)
        Me.GroupBox1.Controls.Add(Me.Lbl_QueryOrSOAP)
        Me.GroupBox1.Controls.Add(Me.Lbl_CompanyName)
        Me.GroupBox1.Controls.Add(Me.Lbl_FunctionName)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(769, 360)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Modify Saved Template :"
        '
        'Btn_Previous
        '
        Me.Btn_Previous.Location = New System.Drawing.Point(382, 372)
        Me.Btn_Previous.Name = "Btn_Previous"
        Me.Btn_Previous.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Previous.TabIndex = 75
        Me.Btn_Previous.Text = "Previous"
        Me.Btn_Previous.UseVisualStyleBackColor = True
        '
        'Btn_Next
        '
        Me.Btn_Next.Location = New System.Drawing.Point(462, 372)
        Me.Btn_Next.Name = "Btn_Next"
        Me.Btn_Next.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Next.TabIndex = 74
        Me.Btn_Next.Text = "Next"
        Me.Btn_Next.UseVisualStyleBackColor = True
        '
        'Btn_Edit
        '
        Me.Btn_Edit.Location = New System.Drawing.Point(542, 372)
        Me.Btn_Edit.Name = "Btn_Edit"
        Me.Btn_Edit.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Edit.TabIndex = 73
        Me.Btn_Edit.Text = "Edit"
        Me.Btn_Edit.UseVisualStyleBackColor = True
        '
        'Btn_Modify
        '
        Me.Btn_Modify.Location = New System.Drawing.Point(622, 372)
        Me.Btn_Modify.Name = "Btn_Modify"
        Me.Btn_Modify.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Modify.TabIndex = 72
        Me.Btn_Modify.Text = "Update"
        Me.Btn_Modify.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(702, 372)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.Btn_Cancel.TabIndex = 71
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Txt_TblNo
        '
        Me.Txt_TblNo.Location = New System.Drawing.Point(123, 376)
        Me.Txt_TblNo.Name = "Txt_TblNo"
        Me.Txt_TblNo.Size = New System.Drawing.Size(43, 20)
        Me.Txt_TblNo.TabIndex = 76
        Me.Txt_TblNo.Visible = False
        '
        'Txt_TblName
        '
        Me.Txt_TblName.Location = New System.Drawing.Point(172, 376)
        Me.Txt_TblName.Name = "Txt_TblName"
        Me.Txt_TblName.Size = New System.Drawing.Size(36, 20)
        Me.Txt_TblName.TabIndex = 77
        Me.Txt_TblName.Visible = False
        '
        'Txt_ActualtblName
        '
        Me.Txt_ActualtblName.Location = New System.Drawing.Point(214, 376)
        Me.Txt_ActualtblName.Name = "Txt_ActualtblName"
        Me.Txt_ActualtblName.Size = New System.Drawing.Size(39, 20)
        Me.Txt_ActualtblName.TabIndex = 78
        Me.Txt_ActualtblName.Visible = False
        '
        'Lbl_FunctionName
        '
        Me.Lbl_FunctionName.AutoSize = True
        Me.Lbl_FunctionName.Location = New System.Drawing.Point(24, 29)
        Me.Lbl_FunctionName.Name = "Lbl_FunctionName"
        Me.Lbl_FunctionName.Size = New System.Drawing.Size(85, 13)
        Me.Lbl_FunctionName.TabIndex = 0
        Me.Lbl_FunctionName.Text = "Function Name :"
        '
        'Lbl_CompanyName
        '
        Me.Lbl_CompanyName.AutoSize = True
        Me.Lbl_CompanyName.Location = New System.Drawing.Point(21, 66)
        Me.Lbl_CompanyName.Name = "Lbl_CompanyName"
        Me.Lbl_CompanyName.Size = New System.Drawing.Size(88, 13)
        Me.Lbl_CompanyName.TabIndex = 1
        Me.Lbl_CompanyName.Text = "Company Name :"
        '
        'Lbl_QueryOrSOAP
        '
        Me.Lbl_QueryOrSOAP.AutoSize = True
        Me.Lbl_QueryOrSOAP.Location = New System.Drawing.Point(28, 106)
        Me.Lbl_QueryOrSOAP.Name = "Lbl_QueryOrSOAP"
        Me.Lbl_QueryOrSOAP.Size = New System.Drawing.Size(81, 13)
        Me.Lbl_QueryOrSOAP.TabIndex = 2
        Me.Lbl_QueryOrSOAP.Text = "Query / SOAP :"
        '
        'Lbl_Condition
        '
        Me.Lbl_Condition.AutoSize = True
        Me.Lbl_Condition.Location = New System.Drawing.Point(52, 278)
        Me.Lbl_Condition.Name = "Lbl_Condition"
        Me.Lbl_Condition.Size = New System.Drawing.Size(57, 13)
        Me.Lbl_Condition.TabIndex = 3
        Me.Lbl_Condition.Text = "Condition :"
        '
        'Lbl_CheckOption
        '
        Me.Lbl_CheckOption.AutoSize = True
        Me.Lbl_CheckOption.Location = New System.Drawing.Point(26, 322)
        Me.Lbl_CheckOption.Name = "Lbl_CheckOption"
        Me.Lbl_CheckOption.Size = New System.Drawing.Size(83, 13)
        Me.Lbl_CheckOption.TabIndex = 4
        Me.Lbl_CheckOption.Text = "Check Options :"
        '
        'Lbl_MonthWise
        '
        Me.Lbl_MonthWise.AutoSize = True
        Me.Lbl_MonthWise.Location = New System.Drawing.Point(424, 29)
        Me.Lbl_MonthWise.Name = "Lbl_MonthWise"
        Me.Lbl_MonthWise.Size = New System.Drawing.Size(67, 13)
        Me.Lbl_MonthWise.TabIndex = 5
        Me.Lbl_MonthWise.Text = "MonthWise :"
        '
        'Lbl_IncrementValue
        '
        Me.Lbl_IncrementValue.AutoSize = True
        Me.Lbl_IncrementValue.Location = New System.Drawing.Point(401, 66)
        Me.Lbl_IncrementValue.Name = "Lbl_IncrementValue"
        Me.Lbl_IncrementValue.Size = New System.Drawing.Size(90, 13)
        Me.Lbl_IncrementValue.TabIndex = 6
        Me.Lbl_IncrementValue.Text = "Increment Value :"
        '
        'Lbl_VchType
        '
        Me.Lbl_VchType.AutoSize = True
        Me.Lbl_VchType.Location = New System.Drawing.Point(411, 106)
        Me.Lbl_VchType.Name = "Lbl_VchType"
        Me.Lbl_VchType.Size = New System.Drawing.Size(80, 13)
        Me.Lbl_VchType.TabIndex = 7
        Me.Lbl_VchType.Text = "Voucher Type :"
        '
        'Lbl_TaskDate
        '
        Me.Lbl_TaskDate.AutoSize = True
        Me.Lbl_TaskDate.Location = New System.Drawing.Point(428, 149)
        Me.Lbl_TaskDate.Name = "Lbl_TaskDate"
        Me.Lbl_TaskDate.Size = New System.Drawing.Size(63, 13)
        Me.Lbl_TaskDate.TabIndex = 8
        Me.Lbl_TaskDate.Text = "Task Date :"
        '
        'Lbl_StartDate
        '
        Me.Lbl_StartDate.AutoSize = True
        Me.Lbl_StartDate.Location = New System.Drawing.Point(430, 193)
        Me.Lbl_StartDate.Name = "Lbl_StartDate"
        Me.Lbl_StartDate.Size = New System.Drawing.Size(61, 13)
        Me.Lbl_StartDate.TabIndex = 9
        Me.Lbl_StartDate.Text = "Start Date :"
        '
        'Lbl_Enddate
        '
        Me.Lbl_Enddate.AutoSize = True
        Me.Lbl_Enddate.Location = New System.Drawing.Point(433, 234)
        Me.Lbl_Enddate.Name = "Lbl_Enddate"
        Me.Lbl_Enddate.Size = New System.Drawing.Size(58, 13)
        Me.Lbl_Enddate.TabIndex = 10
        Me.Lbl_Enddate.Text = "End Date :"
        '
        'Lbl_CompanyNo
        '
        Me.Lbl_CompanyNo.AutoSize = True
        Me.Lbl_CompanyNo.Location = New System.Drawing.Point(394, 278)
        Me.Lbl_CompanyNo.Name = "Lbl_CompanyNo"
        Me.Lbl_CompanyNo.Size = New System.Drawing.Size(97, 13)
        Me.Lbl_CompanyNo.TabIndex = 11
        Me.Lbl_CompanyNo.Text = "Company Number :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(403, 322)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 13)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Template Name :"
        '
        'Txt_TemplateName
        '
        Me.Txt_TemplateName.Location = New System.Drawing.Point(507, 322)
        Me.Txt_TemplateName.Name = "Txt_TemplateName"
        Me.Txt_TemplateName.Size = New System.Drawing.Size(252, 20)
        Me.Txt_TemplateName.TabIndex = 35
        '
        'Txt_Taskdate
        '
        Me.Txt_Taskdate.Location = New System.Drawing.Point(507, 149)
        Me.Txt_Taskdate.Name = "Txt_Taskdate"
        Me.Txt_Taskdate.Size = New System.Drawing.Size(252, 20)
        Me.Txt_Taskdate.TabIndex = 40
        '
        'Txt_Incval
        '
        Me.Txt_Incval.Location = New System.Drawing.Point(507, 66)
        Me.Txt_Incval.Name = "Txt_Incval"
        Me.Txt_Incval.Size = New System.Drawing.Size(252, 20)
        Me.Txt_Incval.TabIndex = 50
        '
        'Cbo_CompanyName
        '
        Me.Cbo_CompanyName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_CompanyName.FormattingEnabled = True
        Me.Cbo_CompanyName.Location = New System.Drawing.Point(127, 66)
        Me.Cbo_CompanyName.Name = "Cbo_CompanyName"
        Me.Cbo_CompanyName.Size = New System.Drawing.Size(252, 21)
        Me.Cbo_CompanyName.TabIndex = 69
        '
        'Txt_FunctionName
        '
        Me.Txt_FunctionName.Location = New System.Drawing.Point(127, 29)
        Me.Txt_FunctionName.Name = "Txt_FunctionName"
        Me.Txt_FunctionName.Size = New System.Drawing.Size(252, 20)
        Me.Txt_FunctionName.TabIndex = 70
        '
        'Txt_Condition
        '
        Me.Txt_Condition.Location = New System.Drawing.Point(127, 278)
        Me.Txt_Condition.Name = "Txt_Condition"
        Me.Txt_Condition.Size = New System.Drawing.Size(252, 20)
        Me.Txt_Condition.TabIndex = 71
        '
        'Txt_CheckOption
        '
        Me.Txt_CheckOption.Location = New System.Drawing.Point(127, 322)
        Me.Txt_CheckOption.Name = "Txt_CheckOption"
        Me.Txt_CheckOption.Size = New System.Drawing.Size(252, 20)
        Me.Txt_CheckOption.TabIndex = 72
        '
        'Txt_MonthWise
        '
        Me.Txt_MonthWise.Location = New System.Drawing.Point(507, 29)
        Me.Txt_MonthWise.Name = "Txt_MonthWise"
        Me.Txt_MonthWise.Size = New System.Drawing.Size(252, 20)
        Me.Txt_MonthWise.TabIndex = 73
        '
        'Txt_VchType
        '
        Me.Txt_VchType.Location = New System.Drawing.Point(507, 106)
        Me.Txt_VchType.Name = "Txt_VchType"
        Me.Txt_VchType.Size = New System.Drawing.Size(252, 20)
        Me.Txt_VchType.TabIndex = 74
        '
        'Txt_StartDate
        '
        Me.Txt_StartDate.Location = New System.Drawing.Point(507, 193)
        Me.Txt_StartDate.Name = "Txt_StartDate"
        Me.Txt_StartDate.Size = New System.Drawing.Size(252, 20)
        Me.Txt_StartDate.TabIndex = 75
        '
        'Txt_EndDate
        '
        Me.Txt_EndDate.Location = New System.Drawing.Point(507, 234)
        Me.Txt_EndDate.Name = "Txt_EndDate"
        Me.Txt_EndDate.Size = New System.Drawing.Size(252, 20)
        Me.Txt_EndDate.TabIndex = 76
        '
        'Cbo_CompanyNo
        '
        Me.Cbo_CompanyNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_CompanyNo.FormattingEnabled = True
        Me.Cbo_CompanyNo.Location = New System.Drawing.Point(507, 278)
        Me.Cbo_CompanyNo.Name = "Cbo_CompanyNo"
        Me.Cbo_CompanyNo.Size = New System.Drawing.Size(252, 21)
        Me.Cbo_CompanyNo.TabIndex = 77
        '
        'RTxt_QuerySOAP
        '
        Me.RTxt_QuerySOAP.Location = New System.Drawing.Point(127, 106)
        Me.RTxt_QuerySOAP.Name = "RTxt_QuerySOAP"
        Me.RTxt_QuerySOAP.Size = New System.Drawing.Size(252, 148)
        Me.RTxt_QuerySOAP.TabIndex = 78
        Me.RTxt_QuerySOAP.Text = ""
        '
        'Frm_TCAAT_ModifySavedTemplate_Vertical
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 401)
        Me.Controls.Add(Me.Txt_TblNo)
        Me.Controls.Add(Me.Txt_TblName)
        Me.Controls.Add(Me.Txt_ActualtblName)
        Me.Controls.Add(Me.Btn_Previous)
        Me.Controls.Add(Me.Btn_Next)
        Me.Controls.Add(Me.Btn_Edit)
        Me.Controls.Add(Me.Btn_Modify)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_TCAAT_ModifySavedTemplate_Vertical"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Modify Saved Template"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Previous As System.Windows.Forms.Button
    Friend WithEvents Btn_Next As System.Windows.Forms.Button
    Friend WithEvents Btn_Edit As System.Windows.Forms.Button
    Friend WithEvents Btn_Modify As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Txt_TblNo As System.Windows.Forms.TextBox
    Friend WithEvents Txt_TblName As System.Windows.Forms.TextBox
    Friend WithEvents Txt_ActualtblName As System.Windows.Forms.TextBox
    Friend WithEvents Lbl_FunctionName As System.Windows.Forms.Label
    Friend WithEvents Lbl_QueryOrSOAP As System.Windows.Forms.Label
    Friend WithEvents Lbl_CompanyName As System.Windows.Forms.Label
    Friend WithEvents Lbl_CheckOption As System.Windows.Forms.Label
    Friend WithEvents Lbl_Condition As System.Windows.Forms.Label
    Friend WithEvents Lbl_TaskDate As System.Windows.Forms.Label
    Friend WithEvents Lbl_VchType As System.Windows.Forms.Label
    Friend WithEvents Lbl_IncrementValue As System.Windows.Forms.Label
    Friend WithEvents Lbl_MonthWise As System.Windows.Forms.Label
    Friend WithEvents Lbl_Enddate As System.Windows.Forms.Label
    Friend WithEvents Lbl_StartDate As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Lbl_CompanyNo As System.Windows.Forms.Label
    Friend WithEvents Txt_TemplateName As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Taskdate As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Incval As System.Windows.Forms.TextBox
    Friend WithEvents Txt_FunctionName As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_CompanyName As System.Windows.Forms.ComboBox
    Friend WithEvents Txt_EndDate As System.Windows.Forms.TextBox
    Friend WithEvents Txt_StartDate As System.Windows.Forms.TextBox
    Friend WithEvents Txt_VchType As System.Windows.Forms.TextBox
    Friend WithEvents Txt_MonthWise As System.Windows.Forms.TextBox
    Friend WithEvents Txt_CheckOption As System.Windows.Forms.TextBox
    Friend WithEvents Txt_Condition As System.Windows.Forms.TextBox
    Friend WithEvents RTxt_QuerySOAP As System.Windows.Forms.RichTextBox
    Friend WithEvents Cbo_CompanyNo As System.Windows.Forms.ComboBox
End Class
