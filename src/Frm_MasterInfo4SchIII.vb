' Declares the Windows Forms controls of a form: check boxes in a group box, two data grids and a
' set of text columns. It also holds four string fields that start empty, and builds the controls
' when the form is constructed. When the form is disposed, it frees its component container before
' the base form is released.
Imports T_CAAT.Frm_FA_MISReport.ClsFun


Imports System.Security.Cryptography
Imports System.ComponentModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods declared with Handles attach to these controls' events, and Friend
    ''' makes the controls reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents Chk_Acc_Ledgers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acc_Groups As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acc_Voucher As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acc_ExpenseLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Acc_GroupSummary As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_GST_RelatedLedgers As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Chk_GeneralInfo_SelectAll As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_VchType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_LedgerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Date As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dgv_Display As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' These four strings start as Nothing, so any code that reads them before assigning them must
    ''' allow for Nothing.
    ''' </summary>
    Private TCmpName As String = Nothing
    Private CurrentSheetName As String = Nothing
    Private SheetName As String = Nothing
    Private Act_SheetName_Dup As String = Nothing

    ''' <summary>
    ''' InitializeComponent runs first, so every control exists before the form is used.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False, the call comes from finalization and managed components are
            ' left alone; components is Nothing if no component was ever added.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
