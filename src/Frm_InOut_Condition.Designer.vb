<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_InOut_Condition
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_InOut_Condition))
        Me.Rb_InFlowStatement = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Rb_OutFlow_Statement = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_Column_Wise = New System.Windows.Forms.RadioButton()
        Me.Rb_Row_Wise = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Txt_WorkbookName = New System.Windows.Forms.TextBox()
        Me.Cbo_DB_SelectFld = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Cbo_GroupBy = New System.Windows.Forms.ComboBox()
        Me.Chk_SummarisedOn = New System.Windows.Forms.CheckedListBox()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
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
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Rb_OutFlow_Statement)
        Me.GroupBox3.Controls.Add(Me.Rb_InFlowStatement)
        Me.GroupBox3.Location = New System.Drawing.Point(4, 54)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(350, 47)
        Me.GroupBox3.TabIndex = 13
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Statement :"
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_Column_Wise)
        Me.GroupBox1.Controls.Add(Me.Rb_Row_Wise)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(350, 47)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Display Results :"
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
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(40, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Workbook Name :"
        '
        'Txt_WorkbookName
        '
        Me.Txt_WorkbookName.Location = New System.Drawing.Point(139, 155)
        Me.Txt_WorkbookName.Name = "Txt_WorkbookName"
        Me.Txt_WorkbookName.Size = New System.Drawing.Size(194, 20)
        Me.Txt_WorkbookName.TabIndex = 4
        '
        'Cbo_DB_SelectFld
        '
        Me.Cbo_DB_SelectFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_DB_SelectFld.FormattingEnabled = True
        Me.Cbo_DB_SelectFld.Location = New System.Drawing.Point(139, 19)
        Me.Cbo_DB_SelectFld.Name = "Cbo_DB_SelectFld"
        Me.Cbo_DB_SelectFld.Size = New System.Drawing.Size(194, 21)
        Me.Cbo_DB_SelectFld.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 46)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Summarized On :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(65, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Field :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Cbo_GroupBy)
        Me.GroupBox2.Controls.Add(Me.Chk_SummarisedOn)
        Me.GroupBox2.Controls.Add(Me.Cbo_DB_SelectFld)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Txt_WorkbookName)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 105)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(350, 180)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Display Options :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(76, 130)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Group By :"
        '
        'Cbo_GroupBy
        '
        Me.Cbo_GroupBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_GroupBy.FormattingEnabled = True
        Me.Cbo_GroupBy.Location = New System.Drawing.Point(139, 130)
        Me.Cbo_GroupBy.Name = "Cbo_GroupBy"
        Me.Cbo_GroupBy.Size = New System.Drawing.Size(194, 21)
        Me.Cbo_GroupBy.TabIndex = 6
        '
        'Chk_SummarisedOn
        '
        Me.Chk_SummarisedOn.CheckOnClick = True
        Me.Chk_SummarisedOn.FormattingEnabled = True
        Me.Chk_SummarisedOn.Location = New System.Drawing.Point(139, 47)
        Me.Chk_SummarisedOn.Name = "Chk_SummarisedOn"
        Me.Chk_SummarisedOn.Size = New System.Drawing.Size(194, 79)
        Me.Chk_SummarisedOn.TabIndex = 5
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(201, 291)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Ok.TabIndex = 12
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(279, 291)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 11
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Frm_InOut_Condition
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(356, 316)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_InOut_Condition"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Condition"
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Rb_InFlowStatement As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_OutFlow_Statement As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_Column_Wise As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Row_Wise As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Txt_WorkbookName As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_DB_SelectFld As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Chk_SummarisedOn As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Cbo_GroupBy As System.Windows.Forms.ComboBox
End Class
