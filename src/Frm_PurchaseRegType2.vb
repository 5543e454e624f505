' Declares the controls of a Windows Forms dialog, along with a handful of working fields shared
' by the rest of this partial class. The dialog has a tab page, period options with start and end
' date pickers, display-option radio buttons and check boxes, two data grids, and OK, Cancel, Help
' and quick-tip buttons. The constructor builds the controls, and Dispose releases them when the
' form is closed.
Imports WINCER_PF
Imports WINCER_GRD

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_PurchaseRegType2
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring these fields WithEvents lets Handles clauses elsewhere in the partial class bind
    ''' to their events. Each field stays Nothing until InitializeComponent assigns it during
    ''' construction.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rb_Summary_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Display_Ext As System.Windows.Forms.DataGridView
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Grp_DisplayOptionExt As System.Windows.Forms.GroupBox
    Friend WithEvents Grp_Period_Ext As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Custom_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Grp_Custom_Ext As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Together with Dtp_StartDate_Ext, this picker gives the bounds of a custom period inside
    ''' Grp_Custom_Ext.
    ''' </summary>
    Friend WithEvents Dtp_EndDate_Ext As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate_Ext As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Chk_PurchaseVoucher_Ext As System.Windows.Forms.CheckBox
    Friend WithEvents DGV_PurchaseExtract As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Rb_Group_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_SelectAll_Ext As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PE_Group As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PE_Summary As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_PE_Details As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Dim at class level makes these fields Private to the form. All of them start as Nothing
    ''' except XML_DataTable, which is created empty along with the form so that code can fill it
    ''' without first checking for Nothing.
    ''' </summary>
    Dim Deleted_ShtName As String = Nothing
    Dim Org_SheetName As String = Nothing
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing
    Dim XML_DataTable As New DataTable
    ''' <summary>
    ''' The period bounds are kept as strings rather than Date values, so any code that compares
    ''' them must parse them first.
    ''' </summary>
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent has to run before any control field is read, because until then every
    ''' WithEvents field is Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base class still releases the form even if disposing the
        ' components throws.
        Try
            ' Components are released only on an explicit Dispose, not from a finalizer. The field
            ' can be Nothing when nothing was ever placed in a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base call releases the form's window handle and its child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
