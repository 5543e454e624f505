' Declares the controls and working fields of a Windows Forms form, creates its layout through
' InitializeComponent when constructed, and frees the designer's component container on disposal.
' Fields that hold data are created with each form instance, so each open form has its own copies.
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class DayBook_Ledger
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses elsewhere in this partial class attach handlers to these
    ''' controls, and assigning a new control to one of these fields moves those handlers to the new
    ''' instance.
    ''' </summary>
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Chk_VoucherType As CheckedListBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Txt_FileName As TextBox
    Friend WithEvents cmdCancel As Button
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents cmdHelp As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Payroll As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents TabControl1 As CustomTabControl
    Friend WithEvents Input As TabPage
    Friend WithEvents Btn_Browse As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents DataGridViewTextBoxColumn18 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As DataGridViewTextBoxColumn
    Friend WithEvents Dgv_Ledger As DataGridView
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    Friend WithEvents Btn_Load As Button
    Friend WithEvents Txt_LedgerName As TextBox
    Friend WithEvents Cbo_LedgerName As ComboBox
    Friend WithEvents Chk_SelectLedger As CheckedListBox
    Friend WithEvents Txt_ContainOption As TextBox
    Friend WithEvents Cbo_Filter As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Grp_Contains As GroupBox
    Friend WithEvents Grp_Equal As GroupBox
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Btn_LoadGroup As Button

    ''' <summary>
    ''' These strings start as Nothing, not as empty strings, so any code that reads them before
    ''' they are assigned must allow for Nothing.
    ''' </summary>
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing
    ''' <summary>
    ''' The table is created along with the form, so it is never Nothing. Until something fills it,
    ''' it has no columns and no rows.
    ''' </summary>
    Dim XML_DataTable As DataTable = New DataTable
    Dim Ledger As String = Nothing
    ''' <summary>
    ''' The array is declared without a size, so it is Nothing until it is assigned. Reading Length
    ''' or indexing it before then throws.
    ''' </summary>
    Dim Ledger1() As String
    Dim LedgerName As String = Nothing
    ''' <summary>
    ''' The list and the auto-complete collection are created here. An AutoCompleteStringCollection
    ''' is the type that a TextBox or ComboBox takes as its AutoCompleteCustomSource.
    ''' </summary>
    Dim lst As List(Of String) = New List(Of String)
    Dim MySource As AutoCompleteStringCollection = New AutoCompleteStringCollection

    ''' <summary>
    ''' InitializeComponent must run first, because every control field is Nothing until it has run.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs even if disposing the component
        ' container throws.
        Try
            ' When disposing is False, the call comes from finalization, and managed objects must
            ' not be touched. The components field is Nothing when the designer never created a
            ' container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form dispose frees the window handle and disposes the child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
