' Builds the Windows Forms "Voucher Types" dialog with controls only. It has a Default / Display
' Fields radio pair, three group boxes that each hold a pair of check boxes, a small unlabelled
' check box beside each group, extra Select All, Index Sheet and All Voucher Types check boxes,
' and Help, QuickTip, Ok and Cancel buttons. Layout is suspended while controls are created and
' added, then resumed once at the end. The WithEvents fields let Handles clauses attach to these
' controls.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_VoucherType
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first, because every control field stays Nothing until it is
    ''' called.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed members are left alone when called from the finalizer (disposing False).
            If disposing AndAlso components IsNot Nothing Then
                ' InitializeComponent never assigns components, so the guard skips this call
                ' unless something else sets it.
                components.Dispose()
            End If
        Finally
            ' In Finally so the base form still releases its handle and child controls even if
            ' disposing the container throws.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_VoucherType))
        Me.Chk_Manual = New System.Windows.Forms.CheckBox()
        Me.Chk_Automatic = New System.Windows.Forms.CheckBox()
        Me.Chk_Yes = New System.Windows.Forms.CheckBox()
        Me.Chk_No = New System.Windows.Forms.CheckBox()
        Me.Chk_Equal = New System.Windows.Forms.CheckBox()
        Me.Chk_Greater = New System.Windows.Forms.CheckBox()
        Me.Btn_Ok = New System.Windows.Forms.Button()
        Me.Btn_Cancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Btn_Help = New System.Windows.Forms.Button()
        Me.Chk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_NumMethod_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_LedStk_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_TotalVch_SelectAll = New System.Windows.Forms.CheckBox()
        Me.Chk_IndexSheet = New System.Windows.Forms.CheckBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Chk_AllVoucherTypes = New System.Windows.Forms.CheckBox()
        Me.Btn_QuickTip = New System.Windows.Forms.Button()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Rb_Display_Flds = New System.Windows.Forms.RadioButton()
        Me.Rb_Default = New System.Windows.Forms.RadioButton()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.SuspendLayout()
        '
        'Chk_Manual
        '
        Me.Chk_Manual.AutoSize = True
        Me.Chk_Manual.Location = New System.Drawing.Point(208, 31)
        Me.Chk_Manual.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Manual.Name = "Chk_Manual"
        Me.Chk_Manual.Size = New System.Drawing.Size(73, 20)
        Me.Chk_Manual.TabIndex = 3
        Me.Chk_Manual.Text = "Manual"
        Me.Chk_Manual.UseVisualStyleBackColor = True
        '
        'Chk_Automatic
        '
        Me.Chk_Automatic.AutoSize = True
        Me.Chk_Automatic.Location = New System.Drawing.Point(89, 31)
        Me.Chk_Automatic.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Automatic.Name = "Chk_Automatic"
        Me.Chk_Automatic.Size = New System.Drawing.Size(88, 20)
        Me.Chk_Automatic.TabIndex = 4
        Me.Chk_Automatic.Text = "Automatic"
        Me.Chk_Automatic.UseVisualStyleBackColor = True
        '
        'Chk_Yes
        '
        Me.Chk_Yes.AutoSize = True
        Me.Chk_Yes.Location = New System.Drawing.Point(89, 31)
        Me.Chk_Yes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Yes.Name = "Chk_Yes"
        Me.Chk_Yes.Size = New System.Drawing.Size(53, 20)
        Me.Chk_Yes.TabIndex = 5
        Me.Chk_Yes.Text = "Yes"
        Me.Chk_Yes.UseVisualStyleBackColor = True
        '
        'Chk_No
        '
        Me.Chk_No.AutoSize = True
        Me.Chk_No.Location = New System.Drawing.Point(208, 32)
        Me.Chk_No.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_No.Name = "Chk_No"
        Me.Chk_No.Size = New System.Drawing.Size(47, 20)
        Me.Chk_No.TabIndex = 6
        Me.Chk_No.Text = "No"
        Me.Chk_No.UseVisualStyleBackColor = True
        '
        'Chk_Equal
        '
        Me.Chk_Equal.AutoSize = True
        Me.Chk_Equal.Location = New System.Drawing.Point(89, 30)
        Me.Chk_Equal.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Equal.Name = "Chk_Equal"
        Me.Chk_Equal.Size = New System.Drawing.Size(46, 20)
        Me.Chk_Equal.TabIndex = 7
        Me.Chk_Equal.Text = "= 0"
        Me.Chk_Equal.UseVisualStyleBackColor = True
        '
        'Chk_Greater
        '
        Me.Chk_Greater.AutoSize = True
        Me.Chk_Greater.Location = New System.Drawing.Point(208, 30)
        Me.Chk_Greater.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_Greater.Name = "Chk_Greater"
        Me.Chk_Greater.Size = New System.Drawing.Size(53, 20)
        Me.Chk_Greater.TabIndex = 8
        Me.Chk_Greater.Text = "<> 0"
        Me.Chk_Greater.UseVisualStyleBackColor = True
        '
        'Btn_Ok
        '
        Me.Btn_Ok.Location = New System.Drawing.Point(220, 394)
        Me.Btn_Ok.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Ok.Name = "Btn_Ok"
        Me.Btn_Ok.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Ok.TabIndex = 9
        Me.Btn_Ok.Text = "Ok"
        Me.Btn_Ok.UseVisualStyleBackColor = True
        '
        'Btn_Cancel
        '
        Me.Btn_Cancel.Location = New System.Drawing.Point(325, 394)
        Me.Btn_Cancel.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Cancel.Name = "Btn_Cancel"
        Me.Btn_Cancel.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Cancel.TabIndex = 10
        Me.Btn_Cancel.Text = "Cancel"
        Me.Btn_Cancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Chk_Manual)
        Me.GroupBox1.Controls.Add(Me.Chk_Automatic)
        Me.GroupBox1.Location = New System.Drawing.Point(28, 69)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(353, 70)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Numbering Method :"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Chk_Yes)
        Me.GroupBox2.Controls.Add(Me.Chk_No)
        Me.GroupBox2.Location = New System.Drawing.Point(28, 145)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(353, 70)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ledgers Affecting Stock :"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Chk_Equal)
        Me.GroupBox3.Controls.Add(Me.Chk_Greater)
        Me.GroupBox3.Location = New System.Drawing.Point(28, 221)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox3.Size = New System.Drawing.Size(353, 70)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Total Vouchers :"
        '
        'Btn_Help
        '
        Me.Btn_Help.Location = New System.Drawing.Point(9, 395)
        Me.Btn_Help.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_Help.Name = "Btn_Help"
        Me.Btn_Help.Size = New System.Drawing.Size(100, 28)
        Me.Btn_Help.TabIndex = 12
        Me.Btn_Help.Text = "Help"
        Me.Btn_Help.UseVisualStyleBackColor = True
        '
        'Chk_SelectAll
        '
        Me.Chk_SelectAll.AutoSize = True
        Me.Chk_SelectAll.Location = New System.Drawing.Point(147, 365)
        Me.Chk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_SelectAll.Name = "Chk_SelectAll"
        Me.Chk_SelectAll.Size = New System.Drawing.Size(85, 20)
        Me.Chk_SelectAll.TabIndex = 13
        Me.Chk_SelectAll.Text = "Select All"
        Me.Chk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_NumMethod_SelectAll
        '
        Me.Chk_NumMethod_SelectAll.AutoSize = True
        Me.Chk_NumMethod_SelectAll.Location = New System.Drawing.Point(393, 100)
        Me.Chk_NumMethod_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_NumMethod_SelectAll.Name = "Chk_NumMethod_SelectAll"
        Me.Chk_NumMethod_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_NumMethod_SelectAll.TabIndex = 14
        Me.Chk_NumMethod_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_LedStk_SelectAll
        '
        Me.Chk_LedStk_SelectAll.AutoSize = True
        Me.Chk_LedStk_SelectAll.Location = New System.Drawing.Point(393, 176)
        Me.Chk_LedStk_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_LedStk_SelectAll.Name = "Chk_LedStk_SelectAll"
        Me.Chk_LedStk_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_LedStk_SelectAll.TabIndex = 15
        Me.Chk_LedStk_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_TotalVch_SelectAll
        '
        Me.Chk_TotalVch_SelectAll.AutoSize = True
        Me.Chk_TotalVch_SelectAll.Location = New System.Drawing.Point(393, 251)
        Me.Chk_TotalVch_SelectAll.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_TotalVch_SelectAll.Name = "Chk_TotalVch_SelectAll"
        Me.Chk_TotalVch_SelectAll.Size = New System.Drawing.Size(18, 17)
        Me.Chk_TotalVch_SelectAll.TabIndex = 16
        Me.Chk_TotalVch_SelectAll.UseVisualStyleBackColor = True
        '
        'Chk_IndexSheet
        '
        Me.Chk_IndexSheet.AutoSize = True
        Me.Chk_IndexSheet.Checked = True
        Me.Chk_IndexSheet.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_IndexSheet.Location = New System.Drawing.Point(28, 365)
        Me.Chk_IndexSheet.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_IndexSheet.Name = "Chk_IndexSheet"
        Me.Chk_IndexSheet.Size = New System.Drawing.Size(99, 20)
        Me.Chk_IndexSheet.TabIndex = 17
        Me.Chk_IndexSheet.Text = "Index Sheet"
        Me.Chk_IndexSheet.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Chk_AllVoucherTypes)
        Me.GroupBox9.Location = New System.Drawing.Point(73, 290)
        Me.GroupBox9.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox9.Size = New System.Drawing.Size(228, 62)
        Me.GroupBox9.TabIndex = 22
        Me.GroupBox9.TabStop = False
        '
        'Chk_AllVoucherTypes
        '
        Me.Chk_AllVoucherTypes.AutoSize = True
        Me.Chk_AllVoucherTypes.Checked = True
        Me.Chk_AllVoucherTypes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chk_AllVoucherTypes.Location = New System.Drawing.Point(45, 23)
        Me.Chk_AllVoucherTypes.Margin = New System.Windows.Forms.Padding(4)
        Me.Chk_AllVoucherTypes.Name = "Chk_AllVoucherTypes"
        Me.Chk_AllVoucherTypes.Size = New System.Drawing.Size(139, 20)
        Me.Chk_AllVoucherTypes.TabIndex = 7
        Me.Chk_AllVoucherTypes.Text = "All Voucher Types"
        Me.Chk_AllVoucherTypes.UseVisualStyleBackColor = True
        '
        'Btn_QuickTip
        '
        Me.Btn_QuickTip.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Btn_QuickTip.Location = New System.Drawing.Point(112, 394)
        Me.Btn_QuickTip.Margin = New System.Windows.Forms.Padding(4)
        Me.Btn_QuickTip.Name = "Btn_QuickTip"
        Me.Btn_QuickTip.Size = New System.Drawing.Size(100, 28)
        Me.Btn_QuickTip.TabIndex = 23
        Me.Btn_QuickTip.Text = "QuickTip"
        Me.Btn_QuickTip.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Rb_Display_Flds)
        Me.GroupBox10.Controls.Add(Me.Rb_Default)
        Me.GroupBox10.Location = New System.Drawing.Point(28, 9)
        Me.GroupBox10.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox10.Size = New System.Drawing.Size(353, 50)
        Me.GroupBox10.TabIndex = 35
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Select Option :"
        '
        'Rb_Display_Flds
        '
        Me.Rb_Display_Flds.AutoSize = True
        Me.Rb_Display_Flds.Location = New System.Drawing.Point(208, 21)
        Me.Rb_Display_Flds.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Display_Flds.Name = "Rb_Display_Flds"
        Me.Rb_Display_Flds.Size = New System.Drawing.Size(114, 20)
        Me.Rb_Display_Flds.TabIndex = 1
        Me.Rb_Display_Flds.Text = "Display Fields"
        Me.Rb_Display_Flds.UseVisualStyleBackColor = True
        '
        'Rb_Default
        '
        Me.Rb_Default.AutoSize = True
        Me.Rb_Default.Checked = True
        Me.Rb_Default.Location = New System.Drawing.Point(90, 21)
        Me.Rb_Default.Margin = New System.Windows.Forms.Padding(4)
        Me.Rb_Default.Name = "Rb_Default"
        Me.Rb_Default.Size = New System.Drawing.Size(70, 20)
        Me.Rb_Default.TabIndex = 0
        Me.Rb_Default.TabStop = True
        Me.Rb_Default.Text = "Default"
        Me.Rb_Default.UseVisualStyleBackColor = True
        '
        'Frm_VoucherType
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(431, 429)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.Btn_QuickTip)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.Chk_IndexSheet)
        Me.Controls.Add(Me.Chk_TotalVch_SelectAll)
        Me.Controls.Add(Me.Chk_LedStk_SelectAll)
        Me.Controls.Add(Me.Chk_NumMethod_SelectAll)
        Me.Controls.Add(Me.Chk_SelectAll)
        Me.Controls.Add(Me.Btn_Help)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Btn_Cancel)
        Me.Controls.Add(Me.Btn_Ok)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Frm_VoucherType"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Voucher Types"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' These are check boxes, so each pair (Manual/Automatic, Yes/No, = 0/&lt;&gt; 0) can be both,
    ''' one or neither ticked.
    ''' </summary>
    Friend WithEvents Chk_Manual As CheckBox
    Friend WithEvents Chk_Automatic As CheckBox
    Friend WithEvents Chk_Yes As CheckBox
    Friend WithEvents Chk_No As CheckBox
    Friend WithEvents Chk_Equal As CheckBox
    Friend WithEvents Chk_Greater As CheckBox
    Friend WithEvents Btn_Ok As Button
    Friend WithEvents Btn_Cancel As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Btn_Help As Button
    Friend WithEvents Chk_SelectAll As CheckBox
    ''' <summary>
    ''' These three have no text and sit at x 393, each level with one group. For example, y 100
    ''' falls inside GroupBox1's span of 69 to 139.
    ''' </summary>
    Friend WithEvents Chk_NumMethod_SelectAll As CheckBox
    Friend WithEvents Chk_LedStk_SelectAll As CheckBox
    Friend WithEvents Chk_TotalVch_SelectAll As CheckBox
    Friend WithEvents Chk_IndexSheet As CheckBox
    Friend WithEvents GroupBox9 As GroupBox
    ''' <summary>
    ''' Chk_AllVoucherTypes and Chk_IndexSheet both start checked.
    ''' </summary>
    Friend WithEvents Chk_AllVoucherTypes As CheckBox
    Friend WithEvents Btn_QuickTip As Button
    Friend WithEvents GroupBox10 As GroupBox
    ''' <summary>
    ''' Sharing GroupBox10 makes these two exclusive; Rb_Default starts checked.
    ''' </summary>
    Friend WithEvents Rb_Display_Flds As RadioButton
    Friend WithEvents Rb_Default As RadioButton
End Class
