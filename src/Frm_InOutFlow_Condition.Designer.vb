<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_InOutFlow_Condition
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_InOutFlow_Condition))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Rb_Summary = New System.Windows.Forms.RadioButton()
        Me.Rb_Details = New System.Windows.Forms.RadioButton()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Txt_WorkbookName = New System.Windows.Forms.TextBox()
        Me.Cbo_DB_SummarizedOn = New System.Windows.Forms.ComboBox()
        Me.Cbo_DB_SelectFld = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Grp_Summary = New System.Windows.Forms.GroupBox()
        Me.Rb_Column_Wise = New System.Windows.Forms.RadioButton()
        Me.Rb_Row_Wise = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Cbo_DB_SummarizedOnSec = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Rb_InFlowStatement = New System.Windows.Forms.CheckBox()
        Me.Rb_OutFlow_Statement = New System.Windows.Forms.CheckBox()
        Me.GroupBox2.SuspendLayout()
        Me.Grp_Summary.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'FolderBrowserDialog1
        '
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(279, 271)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 6
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Rb_Summary
        '
        Me.Rb_Summary.AutoSize = True
        Me.Rb_Summary.Location = New System.Drawing.Point(197, 19)
        Me.Rb_Summary.Name = "Rb_Summary"
        Me.Rb_Summary.Size = New System.Drawing.Size(68, 17)
        Me.Rb_Summary.TabIndex = 1
        Me.Rb_Summary.Text = "Summary"
        Me.Rb_Summary.UseVisualStyleBackColor = True
        '
        'Rb_Details
        '
        Me.Rb_Details.AutoSize = True
        Me.Rb_Details.Checked = True
        Me.Rb_Details.Location = New System.Drawing.Point(70, 19)
        Me.Rb_Details.Name = "Rb_Details"
        Me.Rb_Details.Size = New System.Drawing.Size(57, 17)
        Me.Rb_Details.TabIndex = 0
        Me.Rb_Details.TabStop = True
        Me.Rb_Details.Text = "Details"
        Me.Rb_Details.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(201, 271)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Ok.TabIndex = 7
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(52, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Workbook Name :"
        '
        'Txt_WorkbookName
        '
        Me.Txt_WorkbookName.Location = New System.Drawing.Point(158, 94)
        Me.Txt_WorkbookName.Name = "Txt_WorkbookName"
        Me.Txt_WorkbookName.Size = New System.Drawing.Size(155, 20)
        Me.Txt_WorkbookName.TabIndex = 4
        '
        'Cbo_DB_SummarizedOn
        '
        Me.Cbo_DB_SummarizedOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_DB_SummarizedOn.FormattingEnabled = True
        Me.Cbo_DB_SummarizedOn.Location = New System.Drawing.Point(158, 39)
        Me.Cbo_DB_SummarizedOn.Name = "Cbo_DB_SummarizedOn"
        Me.Cbo_DB_SummarizedOn.Size = New System.Drawing.Size(155, 21)
        Me.Cbo_DB_SummarizedOn.TabIndex = 3
        '
        'Cbo_DB_SelectFld
        '
        Me.Cbo_DB_SelectFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_DB_SelectFld.FormattingEnabled = True
        Me.Cbo_DB_SelectFld.Location = New System.Drawing.Point(158, 12)
        Me.Cbo_DB_SelectFld.Name = "Cbo_DB_SelectFld"
        Me.Cbo_DB_SelectFld.Size = New System.Drawing.Size(155, 21)
        Me.Cbo_DB_SelectFld.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(22, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Summarize On (Primary) :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(77, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Field :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Grp_Summary)
        Me.GroupBox2.Controls.Add(Me.Rb_Summary)
        Me.GroupBox2.Controls.Add(Me.Rb_Details)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 105)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(350, 163)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display Options :"
        '
        'Grp_Summary
        '
        Me.Grp_Summary.Controls.Add(Me.Cbo_DB_SummarizedOnSec)
        Me.Grp_Summary.Controls.Add(Me.Label4)
        Me.Grp_Summary.Controls.Add(Me.Label3)
        Me.Grp_Summary.Controls.Add(Me.Txt_WorkbookName)
        Me.Grp_Summary.Controls.Add(Me.Cbo_DB_SummarizedOn)
        Me.Grp_Summary.Controls.Add(Me.Cbo_DB_SelectFld)
        Me.Grp_Summary.Controls.Add(Me.Label2)
        Me.Grp_Summary.Controls.Add(Me.Label1)
        Me.Grp_Summary.Location = New System.Drawing.Point(23, 38)
        Me.Grp_Summary.Name = "Grp_Summary"
        Me.Grp_Summary.Size = New System.Drawing.Size(322, 120)
        Me.Grp_Summary.TabIndex = 2
        Me.Grp_Summary.TabStop = False
        '
        'Rb_Column_Wise
        '
        Me.Rb_Column_Wise.AutoSize = True
        Me.Rb_Column_Wise.Checked = True
        Me.Rb_Column_Wise.Location = New System.Drawing.Point(69, 22)
        Me.Rb_Column_Wise.Name = "Rb_Column_Wise"
        Me.Rb_Column_Wise.Size = New System.Drawing.Size(87, 17)
        Me.Rb_Column_Wise.TabIndex = 1
        Me.Rb_Column_Wise.TabStop = True
        Me.Rb_Column_Wise.Text = "Column-Wise"
        Me.Rb_Column_Wise.UseVisualStyleBackColor = True
        '
        'Rb_Row_Wise
        '
        Me.Rb_Row_Wise.AutoSize = True
        Me.Rb_Row_Wise.Location = New System.Drawing.Point(196, 22)
        Me.Rb_Row_Wise.Name = "Rb_Row_Wise"
        Me.Rb_Row_Wise.Size = New System.Drawing.Size(74, 17)
        Me.Rb_Row_Wise.TabIndex = 0
        Me.Rb_Row_Wise.Text = "Row-Wise"
        Me.Rb_Row_Wise.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_Column_Wise)
        Me.GroupBox1.Controls.Add(Me.Rb_Row_Wise)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(350, 47)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Results :"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_OutFlow_Statement)
        Me.GroupBox3.Controls.Add(Me.Rb_InFlowStatement)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 54)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(350, 47)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Statement :"
        '
        'Cbo_DB_SummarizedOnSec
        '
        Me.Cbo_DB_SummarizedOnSec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_DB_SummarizedOnSec.FormattingEnabled = True
        Me.Cbo_DB_SummarizedOnSec.Location = New System.Drawing.Point(158, 66)
        Me.Cbo_DB_SummarizedOnSec.Name = "Cbo_DB_SummarizedOnSec"
        Me.Cbo_DB_SummarizedOnSec.Size = New System.Drawing.Size(155, 21)
        Me.Cbo_DB_SummarizedOnSec.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(141, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Summarize On (Secondary) :"
        '
        'Rb_InFlowStatement
        '
        Me.Rb_InFlowStatement.AutoSize = True
        Me.Rb_InFlowStatement.Checked = True
        Me.Rb_InFlowStatement.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Rb_InFlowStatement.Location = New System.Drawing.Point(69, 19)
        Me.Rb_InFlowStatement.Name = "Rb_InFlowStatement"
        Me.Rb_InFlowStatement.Size = New System.Drawing.Size(54, 17)
        Me.Rb_InFlowStatement.TabIndex = 2
        Me.Rb_InFlowStatement.Text = "Inflow"
        Me.Rb_InFlowStatement.UseVisualStyleBackColor = True
        '
        'Rb_OutFlow_Statement
        '
        Me.Rb_OutFlow_Statement.AutoSize = True
        Me.Rb_OutFlow_Statement.Checked = True
        Me.Rb_OutFlow_Statement.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Rb_OutFlow_Statement.Location = New System.Drawing.Point(196, 19)
        Me.Rb_OutFlow_Statement.Name = "Rb_OutFlow_Statement"
        Me.Rb_OutFlow_Statement.Size = New System.Drawing.Size(62, 17)
        Me.Rb_OutFlow_Statement.TabIndex = 3
        Me.Rb_OutFlow_Statement.Text = "Outflow"
        Me.Rb_OutFlow_Statement.UseVisualStyleBackColor = True
        '
        'Frm_InOutFlow_Condition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 296)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_InOutFlow_Condition"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Condition"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.Grp_Summary.ResumeLayout(False)
        Me.Grp_Summary.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Rb_Summary As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details As System.Windows.Forms.RadioButton
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Txt_WorkbookName As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_DB_SummarizedOn As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_DB_SelectFld As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Grp_Summary As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Column_Wise As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Row_Wise As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Cbo_DB_SummarizedOnSec As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Rb_OutFlow_Statement As System.Windows.Forms.CheckBox
    Friend WithEvents Rb_InFlowStatement As System.Windows.Forms.CheckBox
End Class
