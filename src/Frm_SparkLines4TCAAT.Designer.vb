<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_SparkLines4TCAAT
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_SparkLines4TCAAT))
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Rb_CombineDrCrInSingleColumn = New System.Windows.Forms.RadioButton()
        Me.Rb_DebitCreditBalances_Separate = New System.Windows.Forms.RadioButton()
        Me.Rb_DebitFirstCreditSecond = New System.Windows.Forms.RadioButton()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Grp_DrCrInSame = New System.Windows.Forms.GroupBox()
        Me.Rb_DrCr_CreditMinusDebit = New System.Windows.Forms.RadioButton()
        Me.Rb_DrCr_DebitMinusCredit = New System.Windows.Forms.RadioButton()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Grp_DrCrInSame.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Rb_CombineDrCrInSingleColumn
        '
        Me.Rb_CombineDrCrInSingleColumn.AutoSize = True
        Me.Rb_CombineDrCrInSingleColumn.Location = New System.Drawing.Point(35, 85)
        Me.Rb_CombineDrCrInSingleColumn.Name = "Rb_CombineDrCrInSingleColumn"
        Me.Rb_CombineDrCrInSingleColumn.Size = New System.Drawing.Size(251, 17)
        Me.Rb_CombineDrCrInSingleColumn.TabIndex = 3
        Me.Rb_CombineDrCrInSingleColumn.Text = "Combine Debits and Credits into a single column"
        Me.Rb_CombineDrCrInSingleColumn.UseVisualStyleBackColor = True
        '
        'Rb_DebitCreditBalances_Separate
        '
        Me.Rb_DebitCreditBalances_Separate.AutoSize = True
        Me.Rb_DebitCreditBalances_Separate.Location = New System.Drawing.Point(35, 53)
        Me.Rb_DebitCreditBalances_Separate.Name = "Rb_DebitCreditBalances_Separate"
        Me.Rb_DebitCreditBalances_Separate.Size = New System.Drawing.Size(298, 17)
        Me.Rb_DebitCreditBalances_Separate.TabIndex = 1
        Me.Rb_DebitCreditBalances_Separate.Text = "Debit, Credit and Debit/Credit Balances in separate pages"
        Me.Rb_DebitCreditBalances_Separate.UseVisualStyleBackColor = True
        '
        'Rb_DebitFirstCreditSecond
        '
        Me.Rb_DebitFirstCreditSecond.AutoSize = True
        Me.Rb_DebitFirstCreditSecond.Checked = True
        Me.Rb_DebitFirstCreditSecond.Location = New System.Drawing.Point(35, 21)
        Me.Rb_DebitFirstCreditSecond.Name = "Rb_DebitFirstCreditSecond"
        Me.Rb_DebitFirstCreditSecond.Size = New System.Drawing.Size(294, 17)
        Me.Rb_DebitFirstCreditSecond.TabIndex = 0
        Me.Rb_DebitFirstCreditSecond.TabStop = True
        Me.Rb_DebitFirstCreditSecond.Text = "Debit Balances first and then followed by Credit Balances"
        Me.Rb_DebitFirstCreditSecond.UseVisualStyleBackColor = True
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(220, 162)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 25)
        Me.btn_ok.TabIndex = 12
        Me.btn_ok.Text = "Ok"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(301, 162)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 25)
        Me.btn_Cancel.TabIndex = 11
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Grp_DrCrInSame)
        Me.GroupBox1.Controls.Add(Me.Rb_DebitFirstCreditSecond)
        Me.GroupBox1.Controls.Add(Me.Rb_CombineDrCrInSingleColumn)
        Me.GroupBox1.Controls.Add(Me.Rb_DebitCreditBalances_Separate)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(367, 148)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Options :"
        '
        'Grp_DrCrInSame
        '
        Me.Grp_DrCrInSame.Controls.Add(Me.Rb_DrCr_CreditMinusDebit)
        Me.Grp_DrCrInSame.Controls.Add(Me.Rb_DrCr_DebitMinusCredit)
        Me.Grp_DrCrInSame.Location = New System.Drawing.Point(35, 109)
        Me.Grp_DrCrInSame.Name = "Grp_DrCrInSame"
        Me.Grp_DrCrInSame.Size = New System.Drawing.Size(301, 31)
        Me.Grp_DrCrInSame.TabIndex = 4
        Me.Grp_DrCrInSame.TabStop = False
        '
        'Rb_DrCr_CreditMinusDebit
        '
        Me.Rb_DrCr_CreditMinusDebit.AutoSize = True
        Me.Rb_DrCr_CreditMinusDebit.Location = New System.Drawing.Point(158, 10)
        Me.Rb_DrCr_CreditMinusDebit.Name = "Rb_DrCr_CreditMinusDebit"
        Me.Rb_DrCr_CreditMinusDebit.Size = New System.Drawing.Size(86, 17)
        Me.Rb_DrCr_CreditMinusDebit.TabIndex = 1
        Me.Rb_DrCr_CreditMinusDebit.Text = "Credit - Debit"
        Me.Rb_DrCr_CreditMinusDebit.UseVisualStyleBackColor = True
        '
        'Rb_DrCr_DebitMinusCredit
        '
        Me.Rb_DrCr_DebitMinusCredit.AutoSize = True
        Me.Rb_DrCr_DebitMinusCredit.Checked = True
        Me.Rb_DrCr_DebitMinusCredit.Location = New System.Drawing.Point(38, 10)
        Me.Rb_DrCr_DebitMinusCredit.Name = "Rb_DrCr_DebitMinusCredit"
        Me.Rb_DrCr_DebitMinusCredit.Size = New System.Drawing.Size(86, 17)
        Me.Rb_DrCr_DebitMinusCredit.TabIndex = 0
        Me.Rb_DrCr_DebitMinusCredit.TabStop = True
        Me.Rb_DrCr_DebitMinusCredit.Text = "Debit - Credit"
        Me.Rb_DrCr_DebitMinusCredit.UseVisualStyleBackColor = True
        '
        'Frm_SparkLines4TCAAT
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 191)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.btn_Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_SparkLines4TCAAT"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sparklines"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Grp_DrCrInSame.ResumeLayout(False)
        Me.Grp_DrCrInSame.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents btn_ok As Button
    Friend WithEvents btn_Cancel As Button
    Friend WithEvents Rb_DebitFirstCreditSecond As RadioButton
    Friend WithEvents Rb_DebitCreditBalances_Separate As RadioButton
    Friend WithEvents Rb_CombineDrCrInSingleColumn As RadioButton
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Grp_DrCrInSame As GroupBox
    Friend WithEvents Rb_DrCr_CreditMinusDebit As RadioButton
    Friend WithEvents Rb_DrCr_DebitMinusCredit As RadioButton
End Class
