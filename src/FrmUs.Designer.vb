<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmUs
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
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.LabelBuild = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Lbl_Demo = New System.Windows.Forms.Label()
        Me.lblNoofDays = New System.Windows.Forms.Label()
        Me.lblLicencedTo = New System.Windows.Forms.Label()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.lbl_Expiry_Date = New System.Windows.Forms.Label()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.LabelBuild, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Lbl_Demo, 0, 7)
        Me.TableLayoutPanel2.Controls.Add(Me.lblNoofDays, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblLicencedTo, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.lblSerial, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lbl_Expiry_Date, 0, 5)
        Me.TableLayoutPanel2.Controls.Add(Me.LabelCopyright, 0, 6)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(4, 4)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 8
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(637, 454)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'LabelBuild
        '
        Me.LabelBuild.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelBuild.AutoSize = True
        Me.LabelBuild.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
        Me.LabelBuild.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelBuild.Location = New System.Drawing.Point(8, 151)
        Me.LabelBuild.Margin = New System.Windows.Forms.Padding(8, 0, 4, 0)
        Me.LabelBuild.MaximumSize = New System.Drawing.Size(0, 21)
        Me.LabelBuild.Name = "LabelBuild"
        Me.LabelBuild.Size = New System.Drawing.Size(136, 20)
        Me.LabelBuild.TabIndex = 4
        Me.LabelBuild.Text = "Build 25.08.01.01"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox1.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(629, 131)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'Lbl_Demo
        '
        Me.Lbl_Demo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Lbl_Demo.AutoSize = True
        Me.Lbl_Demo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
        Me.Lbl_Demo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Lbl_Demo.Location = New System.Drawing.Point(4, 421)
        Me.Lbl_Demo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lbl_Demo.Name = "Lbl_Demo"
        Me.Lbl_Demo.Size = New System.Drawing.Size(0, 20)
        Me.Lbl_Demo.TabIndex = 14
        '
        'lblNoofDays
        '
        Me.lblNoofDays.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblNoofDays.AutoSize = True
        Me.lblNoofDays.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
        Me.lblNoofDays.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNoofDays.Location = New System.Drawing.Point(4, 196)
        Me.lblNoofDays.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNoofDays.Name = "lblNoofDays"
        Me.lblNoofDays.Size = New System.Drawing.Size(234, 20)
        Me.lblNoofDays.TabIndex = 9
        Me.lblNoofDays.Text = "Number Of Days Remaining : "
        '
        'lblLicencedTo
        '
        Me.lblLicencedTo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblLicencedTo.AutoSize = True
        Me.lblLicencedTo.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
        Me.lblLicencedTo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLicencedTo.Location = New System.Drawing.Point(4, 241)
        Me.lblLicencedTo.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLicencedTo.Name = "lblLicencedTo"
        Me.lblLicencedTo.Size = New System.Drawing.Size(121, 20)
        Me.lblLicencedTo.TabIndex = 7
        Me.lblLicencedTo.Text = "Licensed To :  "
        '
        'lblSerial
        '
        Me.lblSerial.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSerial.AutoSize = True
        Me.lblSerial.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
        Me.lblSerial.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSerial.Location = New System.Drawing.Point(4, 286)
        Me.lblSerial.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(131, 20)
        Me.lblSerial.TabIndex = 8
        Me.lblSerial.Text = "Serial Number : "
        '
        'lbl_Expiry_Date
        '
        Me.lbl_Expiry_Date.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbl_Expiry_Date.AutoSize = True
        Me.lbl_Expiry_Date.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
        Me.lbl_Expiry_Date.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl_Expiry_Date.Location = New System.Drawing.Point(4, 331)
        Me.lbl_Expiry_Date.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl_Expiry_Date.Name = "lbl_Expiry_Date"
        Me.lbl_Expiry_Date.Size = New System.Drawing.Size(111, 20)
        Me.lbl_Expiry_Date.TabIndex = 13
        Me.lbl_Expiry_Date.Text = "Expiry Date : "
        '
        'LabelCopyright
        '
        Me.LabelCopyright.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.LabelCopyright.AutoSize = True
        Me.LabelCopyright.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
        Me.LabelCopyright.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelCopyright.Location = New System.Drawing.Point(8, 376)
        Me.LabelCopyright.Margin = New System.Windows.Forms.Padding(8, 0, 4, 0)
        Me.LabelCopyright.MaximumSize = New System.Drawing.Size(0, 21)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(272, 20)
        Me.LabelCopyright.TabIndex = 1
        Me.LabelCopyright.Text = "Copyright : Fabrikam Systems Pvt ltd"
        Me.LabelCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 377.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(645, 462)
        Me.TableLayoutPanel1.TabIndex = 2
        '
        'FrmUs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(645, 462)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmUs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Us"
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents LabelBuild As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Lbl_Demo As Label
    Friend WithEvents lblNoofDays As Label
    Friend WithEvents lblLicencedTo As Label
    Friend WithEvents lblSerial As Label
    Friend WithEvents lbl_Expiry_Date As Label
    Friend WithEvents LabelCopyright As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
