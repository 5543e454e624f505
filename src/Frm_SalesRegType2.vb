' Declares a Windows Forms form as a partial class: its controls, its per-instance working state,
' a constructor and a Dispose override. The controls are Friend WithEvents fields, so other code
' in the assembly can reach them, and handlers in the class can bind to them with Handles clauses.
' The plain fields hold values that the class's methods share for the lifetime of one form
' instance. The constructor runs InitializeComponent. Dispose releases the component container
' before handing off to the base Form.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlStyleName
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_SalesRegType2
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means every Handles clause naming one of these fields is re-attached each time
    ''' the field is assigned. Until InitializeComponent assigns them, each field is Nothing.
    ''' </summary>
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As System.Windows.Forms.TabPage
    Friend WithEvents Rb_Summary_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Details_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Display_Ext As System.Windows.Forms.DataGridView
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents Rb_Custom_Ext As System.Windows.Forms.RadioButton
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Grp_Custom_Ext As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate_Ext As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate_Ext As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Chk_SalesVoucher_Ext As System.Windows.Forms.CheckBox
    Friend WithEvents DGV_SalesExtract As System.Windows.Forms.DataGridView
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
    Friend WithEvents Chk_SE_Group As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SE_Summary As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SE_Details As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_SelectAll_Ext As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' These string fields start as Nothing, not as empty strings, so any method reading them
    ''' before they are assigned receives Nothing.
    ''' </summary>
    Dim Deleted_ShtName As String = Nothing
    Dim Org_SheetName As String = Nothing
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing
    ''' <summary>
    ''' A new, empty DataTable with no columns is created once per form instance as a field
    ''' initializer. It runs before the constructor body, so it exists before InitializeComponent.
    ''' </summary>
    Dim XML_DataTable As New System.Data.DataTable
    ''' <summary>
    ''' The start and end values are stored as String rather than Date, so any date logic must
    ''' convert them.
    ''' </summary>
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first, because every control field above stays Nothing until it
    ''' is assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The attribute makes the debugger step over this method instead of into it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures MyBase.Dispose still runs if disposing the container throws.
        Try
            ' When disposing is False, the call comes from finalization, and managed objects are
            ' left alone. The Nothing check covers a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
