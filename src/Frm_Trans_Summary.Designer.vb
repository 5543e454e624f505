<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Trans_Summary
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Trans_Summary))
        Me.Grp_Summary = New System.Windows.Forms.GroupBox()
        Me.Btn_SelectPath = New System.Windows.Forms.Button()
        Me.Txt_ExistingLocation = New System.Windows.Forms.TextBox()
        Me.Cbo_DB_SummarizedOnSec = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Txt_WorkbookName = New System.Windows.Forms.TextBox()
        Me.Cbo_DB_SummarizedOn = New System.Windows.Forms.ComboBox()
        Me.Cbo_DB_SelectFld = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Grp_Summary.SuspendLayout()
        Me.SuspendLayout()
        '
        'Grp_Summary
        '
        Me.Grp_Summary.Controls.Add(Me.Btn_SelectPath)
        Me.Grp_Summary.Controls.Add(Me.Txt_ExistingLocation)
        Me.Grp_Summary.Controls.Add(Me.Cbo_DB_SummarizedOnSec)
        Me.Grp_Summary.Controls.Add(Me.Label4)
        Me.Grp_Summary.Controls.Add(Me.Label3)
        Me.Grp_Summary.Controls.Add(Me.Txt_WorkbookName)
        Me.Grp_Summary.Controls.Add(Me.Cbo_DB_SummarizedOn)
        Me.Grp_Summary.Controls.Add(Me.Cbo_DB_SelectFld)
        Me.Grp_Summary.Controls.Add(Me.Label2)
        Me.Grp_Summary.Controls.Add(Me.Label1)
        Me.Grp_Summary.Location = New System.Drawing.Point(6, 7)
        Me.Grp_Summary.Name = "Grp_Summary"
        Me.Grp_Summary.Size = New System.Drawing.Size(381, 177)
        Me.Grp_Summary.TabIndex = 3
        Me.Grp_Summary.TabStop = False
        '
        'Btn_SelectPath
        '
        Me.Btn_SelectPath.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_SelectPath.Location = New System.Drawing.Point(312, 116)
        Me.Btn_SelectPath.Name = "Btn_SelectPath"
        Me.Btn_SelectPath.Size = New System.Drawing.Size(54, 21)
        Me.Btn_SelectPath.TabIndex = 27
        Me.Btn_SelectPath.Text = "Path"
        Me.Btn_SelectPath.UseVisualStyleBackColor = True
        '
        'Txt_ExistingLocation
        '
        Me.Txt_ExistingLocation.Location = New System.Drawing.Point(13, 116)
        Me.Txt_ExistingLocation.Name = "Txt_ExistingLocation"
        Me.Txt_ExistingLocation.Size = New System.Drawing.Size(293, 20)
        Me.Txt_ExistingLocation.TabIndex = 26
        '
        'Cbo_DB_SummarizedOnSec
        '
        Me.Cbo_DB_SummarizedOnSec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_DB_SummarizedOnSec.FormattingEnabled = True
        Me.Cbo_DB_SummarizedOnSec.Location = New System.Drawing.Point(166, 83)
        Me.Cbo_DB_SummarizedOnSec.Name = "Cbo_DB_SummarizedOnSec"
        Me.Cbo_DB_SummarizedOnSec.Size = New System.Drawing.Size(200, 21)
        Me.Cbo_DB_SummarizedOnSec.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(141, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Summarize On (Secondary) :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(57, 147)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Workbook Name :"
        '
        'Txt_WorkbookName
        '
        Me.Txt_WorkbookName.Location = New System.Drawing.Point(166, 147)
        Me.Txt_WorkbookName.Name = "Txt_WorkbookName"
        Me.Txt_WorkbookName.Size = New System.Drawing.Size(200, 20)
        Me.Txt_WorkbookName.TabIndex = 4
        '
        'Cbo_DB_SummarizedOn
        '
        Me.Cbo_DB_SummarizedOn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_DB_SummarizedOn.FormattingEnabled = True
        Me.Cbo_DB_SummarizedOn.Location = New System.Drawing.Point(166, 50)
        Me.Cbo_DB_SummarizedOn.Name = "Cbo_DB_SummarizedOn"
        Me.Cbo_DB_SummarizedOn.Size = New System.Drawing.Size(200, 21)
        Me.Cbo_DB_SummarizedOn.TabIndex = 3
        '
        'Cbo_DB_SelectFld
        '
        Me.Cbo_DB_SelectFld.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cbo_DB_SelectFld.FormattingEnabled = True
        Me.Cbo_DB_SelectFld.Location = New System.Drawing.Point(166, 17)
        Me.Cbo_DB_SelectFld.Name = "Cbo_DB_SelectFld"
        Me.Cbo_DB_SelectFld.Size = New System.Drawing.Size(200, 21)
        Me.Cbo_DB_SelectFld.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Summarize On (Primary) :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(81, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Field :"
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(312, 189)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Cancel.TabIndex = 8
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(231, 189)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.Btn_Ok.TabIndex = 9
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Frm_Trans_Summary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(393, 214)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Controls.Add(Me.Grp_Summary)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Trans_Summary"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Details / Summary"
        Me.Grp_Summary.ResumeLayout(False)
        Me.Grp_Summary.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Grp_Summary As System.Windows.Forms.GroupBox
    Friend WithEvents Cbo_DB_SummarizedOnSec As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Txt_WorkbookName As System.Windows.Forms.TextBox
    Friend WithEvents Cbo_DB_SummarizedOn As System.Windows.Forms.ComboBox
    Friend WithEvents Cbo_DB_SelectFld As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Btn_SelectPath As System.Windows.Forms.Button
    Friend WithEvents Txt_ExistingLocation As System.Windows.Forms.TextBox
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_Ok As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
