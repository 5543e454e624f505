' Windows form whose designer code lays out Create/Alter/Delete choices, a worksheet option, an
' import-target choice and a read-only ledger grid, and whose own methods act on the active sheet
' of the Excel host. PerformFunction records the active sheet's name, toggles AutoFilter from A1
' and sets the all flag. It then hands off to createLedger or UpdateLedger according to
' ActionType, so a caller must set ActionType before calling it. ValidateIfContainsLedgers is a
' separate check of the header in A1.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_ImportLedgers
    Inherits System.Windows.Forms.Form

    Dim exitStatus As Boolean = False
    ''' <summary>
    ''' PerformFunction sets this only after the sheet name is read and AutoFilter toggled, so an
    ''' exception in those steps leaves it False.
    ''' </summary>
    Dim all As Boolean = False
    Public AsXMlData As Boolean = False
    Public savePAth As String = Nothing
    ''' <summary>
    ''' Name of the sheet that was active when PerformFunction started, read before A1 is selected.
    ''' </summary>
    Dim actSheet As String = Nothing
    ''' <summary>
    ''' Stays Nothing until a caller sets it; PerformFunction reads it only after the filter toggle,
    ''' so the toggle happens whatever its value.
    ''' </summary>
    Public ActionType As String = Nothing

    ''' <summary>
    ''' With the designer defaults, Create, Tally and Current Worksheet start checked, the
    ''' Alter/Delete group starts disabled and the folder controls start hidden.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' InitializeComponent never assigns components, so it stays Nothing here and this
            ' check keeps Dispose from throwing.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs even if disposing the components throws.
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
        Me.btn_Cancel = New System.Windows.Forms.Button()
        Me.btn_Ok = New System.Windows.Forms.Button()
        Me.rb_CurrentSheet = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rb_delete = New System.Windows.Forms.RadioButton()
        Me.rb_Alter = New System.Windows.Forms.RadioButton()
        Me.rb_Create = New System.Windows.Forms.RadioButton()
        Me.grp_Create = New System.Windows.Forms.GroupBox()
        Me.grp_AlterOrDelete = New System.Windows.Forms.GroupBox()
        Me.Dgv_Ledgers = New T_CAAT.MyDataGridView.MyDataGridView()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.txt_FolderPath = New System.Windows.Forms.TextBox()
        Me.btn_BrowseForFolder = New System.Windows.Forms.Button()
        Me.grp_ImportTo = New System.Windows.Forms.GroupBox()
        Me.rb_XML = New System.Windows.Forms.RadioButton()
        Me.rb_Tally = New System.Windows.Forms.RadioButton()
        Me.btn_Help = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.grp_Create.SuspendLayout()
        Me.grp_AlterOrDelete.SuspendLayout()
        CType(Me.Dgv_Ledgers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grp_ImportTo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_Cancel
        '
        Me.btn_Cancel.Location = New System.Drawing.Point(398, 438)
        Me.btn_Cancel.Name = "btn_Cancel"
        Me.btn_Cancel.Size = New System.Drawing.Size(75, 23)
        Me.btn_Cancel.TabIndex = 7
        Me.btn_Cancel.Text = "Cancel"
        Me.btn_Cancel.UseVisualStyleBackColor = True
        '
        'btn_Ok
        '
        Me.btn_Ok.Location = New System.Drawing.Point(317, 438)
        Me.btn_Ok.Name = "btn_Ok"
        Me.btn_Ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_Ok.TabIndex = 6
        Me.btn_Ok.Text = "Ok"
        Me.btn_Ok.UseVisualStyleBackColor = True
        '
        'rb_CurrentSheet
        '
        Me.rb_CurrentSheet.AutoSize = True
        Me.rb_CurrentSheet.Checked = True
        Me.rb_CurrentSheet.Location = New System.Drawing.Point(40, 24)
        Me.rb_CurrentSheet.Name = "rb_CurrentSheet"
        Me.rb_CurrentSheet.Size = New System.Drawing.Size(114, 17)
        Me.rb_CurrentSheet.TabIndex = 4
        Me.rb_CurrentSheet.TabStop = True
        Me.rb_CurrentSheet.Text = "Current Worksheet"
        Me.rb_CurrentSheet.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Existing Ledgers :"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Rb_delete)
        Me.GroupBox1.Controls.Add(Me.rb_Alter)
        Me.GroupBox1.Controls.Add(Me.rb_Create)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(467, 58)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select :"
        '
        'Rb_delete
        '
        Me.Rb_delete.AutoSize = True
        Me.Rb_delete.Location = New System.Drawing.Point(357, 24)
        Me.Rb_delete.Name = "Rb_delete"
        Me.Rb_delete.Size = New System.Drawing.Size(56, 17)
        Me.Rb_delete.TabIndex = 2
        Me.Rb_delete.TabStop = True
        Me.Rb_delete.Text = "Delete"
        Me.Rb_delete.UseVisualStyleBackColor = True
        '
        'rb_Alter
        '
        Me.rb_Alter.AutoSize = True
        Me.rb_Alter.Location = New System.Drawing.Point(203, 24)
        Me.rb_Alter.Name = "rb_Alter"
        Me.rb_Alter.Size = New System.Drawing.Size(46, 17)
        Me.rb_Alter.TabIndex = 1
        Me.rb_Alter.TabStop = True
        Me.rb_Alter.Text = "Alter"
        Me.rb_Alter.UseVisualStyleBackColor = True
        '
        'rb_Create
        '
        Me.rb_Create.AutoSize = True
        Me.rb_Create.Checked = True
        Me.rb_Create.Location = New System.Drawing.Point(40, 24)
        Me.rb_Create.Name = "rb_Create"
        Me.rb_Create.Size = New System.Drawing.Size(56, 17)
        Me.rb_Create.TabIndex = 0
        Me.rb_Create.TabStop = True
        Me.rb_Create.Text = "Create"
        Me.rb_Create.UseVisualStyleBackColor = True
        '
        'grp_Create
        '
        Me.grp_Create.Controls.Add(Me.rb_CurrentSheet)
        Me.grp_Create.Location = New System.Drawing.Point(3, 66)
        Me.grp_Create.Name = "grp_Create"
        Me.grp_Create.Size = New System.Drawing.Size(467, 56)
        Me.grp_Create.TabIndex = 11
        Me.grp_Create.TabStop = False
        Me.grp_Create.Text = "Workbook :"
        '
        'grp_AlterOrDelete
        '
        Me.grp_AlterOrDelete.Controls.Add(Me.Dgv_Ledgers)
        Me.grp_AlterOrDelete.Controls.Add(Me.Label1)
        Me.grp_AlterOrDelete.Enabled = False
        Me.grp_AlterOrDelete.Location = New System.Drawing.Point(3, 211)
        Me.grp_AlterOrDelete.Name = "grp_AlterOrDelete"
        Me.grp_AlterOrDelete.Size = New System.Drawing.Size(467, 221)
        Me.grp_AlterOrDelete.TabIndex = 12
        Me.grp_AlterOrDelete.TabStop = False
        Me.grp_AlterOrDelete.Text = "Alter / Delete :"
        '
        'Dgv_Ledgers
        '
        Me.Dgv_Ledgers.AllowUserToAddRows = False
        Me.Dgv_Ledgers.AllowUserToDeleteRows = False
        Me.Dgv_Ledgers.AllowUserToResizeRows = False
        Me.Dgv_Ledgers.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.Dgv_Ledgers.BackgroundColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Dgv_Ledgers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Dgv_Ledgers.Location = New System.Drawing.Point(143, 30)
        Me.Dgv_Ledgers.Name = "Dgv_Ledgers"
        Me.Dgv_Ledgers.ReadOnly = True
        Me.Dgv_Ledgers.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Dgv_Ledgers.Size = New System.Drawing.Size(308, 175)
        Me.Dgv_Ledgers.TabIndex = 13
        Me.Dgv_Ledgers.VirtualMode = True
        '
        'txt_FolderPath
        '
        Me.txt_FolderPath.Location = New System.Drawing.Point(77, 47)
        Me.txt_FolderPath.Name = "txt_FolderPath"
        Me.txt_FolderPath.ReadOnly = True
        Me.txt_FolderPath.Size = New System.Drawing.Size(261, 20)
        Me.txt_FolderPath.TabIndex = 21
        Me.txt_FolderPath.Visible = False
        '
        'btn_BrowseForFolder
        '
        Me.btn_BrowseForFolder.Location = New System.Drawing.Point(344, 45)
        Me.btn_BrowseForFolder.Name = "btn_BrowseForFolder"
        Me.btn_BrowseForFolder.Size = New System.Drawing.Size(99, 23)
        Me.btn_BrowseForFolder.TabIndex = 20
        Me.btn_BrowseForFolder.Text = "Browse for folder "
        Me.btn_BrowseForFolder.UseVisualStyleBackColor = True
        Me.btn_BrowseForFolder.Visible = False
        '
        'grp_ImportTo
        '
        Me.grp_ImportTo.Controls.Add(Me.rb_XML)
        Me.grp_ImportTo.Controls.Add(Me.rb_Tally)
        Me.grp_ImportTo.Controls.Add(Me.btn_BrowseForFolder)
        Me.grp_ImportTo.Controls.Add(Me.txt_FolderPath)
        Me.grp_ImportTo.Location = New System.Drawing.Point(3, 129)
        Me.grp_ImportTo.Name = "grp_ImportTo"
        Me.grp_ImportTo.Size = New System.Drawing.Size(467, 76)
        Me.grp_ImportTo.TabIndex = 22
        Me.grp_ImportTo.TabStop = False
        Me.grp_ImportTo.Text = "Import to :"
        '
        'rb_XML
        '
        Me.rb_XML.AutoSize = True
        Me.rb_XML.Location = New System.Drawing.Point(203, 19)
        Me.rb_XML.Name = "rb_XML"
        Me.rb_XML.Size = New System.Drawing.Size(47, 17)
        Me.rb_XML.TabIndex = 23
        Me.rb_XML.Text = "XML"
        Me.rb_XML.UseVisualStyleBackColor = True
        '
        'rb_Tally
        '
        Me.rb_Tally.AutoSize = True
        Me.rb_Tally.Checked = True
        Me.rb_Tally.Location = New System.Drawing.Point(40, 19)
        Me.rb_Tally.Name = "rb_Tally"
        Me.rb_Tally.Size = New System.Drawing.Size(47, 17)
        Me.rb_Tally.TabIndex = 22
        Me.rb_Tally.TabStop = True
        Me.rb_Tally.Text = "Tally"
        Me.rb_Tally.UseVisualStyleBackColor = True
        '
        'btn_Help
        '
        Me.btn_Help.Location = New System.Drawing.Point(3, 438)
        Me.btn_Help.Name = "btn_Help"
        Me.btn_Help.Size = New System.Drawing.Size(75, 23)
        Me.btn_Help.TabIndex = 23
        Me.btn_Help.Text = "Help"
        Me.btn_Help.UseVisualStyleBackColor = True
        '
        'Frm_ImportLedgers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(473, 465)
        Me.Controls.Add(Me.btn_Help)
        Me.Controls.Add(Me.grp_ImportTo)
        Me.Controls.Add(Me.grp_Create)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn_Cancel)
        Me.Controls.Add(Me.btn_Ok)
        Me.Controls.Add(Me.grp_AlterOrDelete)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_ImportLedgers"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ledgers"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grp_Create.ResumeLayout(False)
        Me.grp_Create.PerformLayout()
        Me.grp_AlterOrDelete.ResumeLayout(False)
        Me.grp_AlterOrDelete.PerformLayout()
        CType(Me.Dgv_Ledgers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grp_ImportTo.ResumeLayout(False)
        Me.grp_ImportTo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btn_Cancel As Button
    Friend WithEvents btn_Ok As Button
    Friend WithEvents rb_CurrentSheet As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Rb_delete As RadioButton
    Friend WithEvents rb_Alter As RadioButton
    Friend WithEvents rb_Create As RadioButton
    Friend WithEvents grp_Create As GroupBox
    Friend WithEvents grp_AlterOrDelete As GroupBox
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    ''' <summary>
    ''' VirtualMode is on, so the grid asks for unbound cell values through CellValueNeeded instead
    ''' of storing them.
    ''' </summary>
    Friend WithEvents Dgv_Ledgers As MyDataGridView.MyDataGridView
    Friend WithEvents txt_FolderPath As TextBox
    Friend WithEvents btn_BrowseForFolder As Button
    Friend WithEvents grp_ImportTo As GroupBox
    Friend WithEvents rb_XML As RadioButton
    Friend WithEvents rb_Tally As RadioButton
    Friend WithEvents btn_Help As Button

    ''' <summary>
    ''' Records the active sheet's name, toggles AutoFilter on the region around A1, then runs the
    ''' action named by ActionType. Callers must set ActionType first; values other than "Import" or
    ''' "Update" run neither action.
    ''' </summary>
    Public Sub PerformFunction()

        ' Any exception from Excel or from the dispatched action is shown as a message box and not
        ' rethrown, so callers cannot detect a failure.
        Try
            actSheet = Globals.ThisAddIn.Application.ActiveSheet().Name()
            ' A1 is selected first because the AutoFilter call below acts on the current
            ' selection.
            Globals.ThisAddIn.Application.ActiveSheet().Range("A1").Select()
            ' With no arguments AutoFilter toggles, so a sheet that already has filter arrows
            ' loses them.
            Globals.ThisAddIn.Application.Selection.Autofilter()
            all = True

            If ActionType = "Import" Then
                createLedger()
            ElseIf ActionType = "Update" Then
                UpdateLedger()
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' True only when A1 of the active sheet reads "Ledger Name", ignoring case.
    ''' </summary>
    Function ValidateIfContainsLedgers() As Boolean
        ValidateIfContainsLedgers = False
        ' Only cell (1,1) is read, so the header must sit exactly in A1.
        If LCase(Globals.ThisAddIn.Application.ActiveSheet().Cells(1, 1).Value) = LCase("Ledger Name") Then
            ValidateIfContainsLedgers = True
        End If

        ValidateIfContainsLedgers = ValidateIfContainsLedgers
    End Function
End Class
