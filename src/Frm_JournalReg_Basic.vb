' Declares the controls and per-instance working fields of a Windows Forms dialog class whose
' other partial parts supply its behavior. The controls are check boxes, radio buttons, date
' pickers, grid columns and buttons. The constructor runs InitializeComponent before anything
' else. Dispose releases the components container only on an explicit dispose, and always hands
' off to the base form.
Imports T_CAAT.Module_Tally_Companies_Creation_Alteration
Imports T_CAAT.Modul_Connection
Imports System.IO.Path
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO.Compression
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in any part of this class attach to these controls' events through
    ''' Handles clauses, and Friend exposes the controls to other code in the same assembly.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Chk_PartyLedgerName_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Narration_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway_Vch As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_Vch_Period As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate_Vch As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate_Vch As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Rb_Custom_Vch As System.Windows.Forms.RadioButton
    Friend WithEvents Chk_Trendlines_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_PriGrp_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Trans_Parent_Vch As System.Windows.Forms.CheckBox
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button

    ''' <summary>
    ''' Class-level Dim fields are Private and belong to each form instance, so all methods of this
    ''' partial class share them.
    ''' </summary>
    Dim msoffice As String = Nothing
    Dim RCnt As Integer = 0
    Dim LedgersListName As String = Nothing
    Dim TrendLine_SheetName As String = Nothing
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing

    Dim XML_DataTable As New DataTable
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim GroupByFld As String = Nothing
    ''' <summary>
    ''' New runs at construction, so these lists start empty rather than Nothing; ArrayList holds
    ''' untyped items, and readers must cast them.
    ''' </summary>
    Dim Ary_Cond As New ArrayList
    Dim Ary_Cond1 As New ArrayList


    Dim Ary_Count As New ArrayList
    Dim Ary_Sum As New ArrayList
    Dim Ary_Avg As New ArrayList
    Dim Ary_Min As New ArrayList
    Dim Ary_Max As New ArrayList
    Dim column As Integer
    Dim MinusCol As Integer
    Dim OtherCol As Integer
    Dim debitCol As String = Nothing
    Dim creditCol As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to an Integer stores 0, so totalCol starts at 0.
    ''' </summary>
    Dim totalCol As Integer = Nothing
    Dim row As Long
    Dim d_n As Integer
    Dim c_n As Integer
    Dim FldName As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first, because the WithEvents control fields stay Nothing until
    ''' it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally guarantees the base form is disposed even if releasing the components throws.
        Try
            ' When disposing is False the call comes from finalization, so other managed objects
            ' are left alone; components may also still be Nothing if it was never assigned.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
