Imports System.Net.NetworkInformation
Imports System.Reflection.Emit

Imports Microsoft.Win32
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            ' The container is touched only when disposing is True, since during finalization
            ' other managed objects may already be collected; it stays Nothing when no designer
            ' components need it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields let handlers bind through Handles clauses; assigning a new object to one
    ''' of these fields moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column20 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column21 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column22 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column23 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column25 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column26 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column27 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column28 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column30 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column31 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column32 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column33 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column34 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column35 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column36 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column37 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column38 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column39 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_OK As System.Windows.Forms.Button
    Friend WithEvents Btn_Cancel As System.Windows.Forms.Button
    Friend WithEvents Btn_QuickTip As System.Windows.Forms.Button
    Friend WithEvents Column29 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Grp_Vouchers As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents DGV_Display As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn99 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn104 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn18 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' The two voucher radio buttons choose between the accounting system's period and a custom
    ''' range taken from the start and end date pickers.
    ''' </summary>
    Friend WithEvents Rb_TallyGateway_Vch As System.Windows.Forms.RadioButton
    Friend WithEvents Grp_CustomVch As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Dtp_EndDate_Vch As System.Windows.Forms.DateTimePicker
    Friend WithEvents Dtp_StartDate_Vch As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Rb_Custom_Vch As System.Windows.Forms.RadioButton
    Friend WithEvents DGV_Display_Vch As System.Windows.Forms.DataGridView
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
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Btn_Help As System.Windows.Forms.Button

    ''' <summary>
    ''' Dim at class level declares Private fields, so nothing outside this class can read these
    ''' names.
    ''' </summary>
    Dim SalesRegisterShtName As String = Nothing
    Dim SalesRegisterColShtName As String = Nothing


    ''' <summary>
    ''' These running totals are instance fields, so they keep their values for as long as this form
    ''' instance lives unless reset before each run.
    ''' </summary>
    Dim InvoiceTotalAmount As Double = 0
    Dim TaxableAmountWithMultiple As Double = 0
    Dim IGSTAmountWithMultiple As Double = 0
    Dim CGSTAmountWithMultiple As Double = 0
    Dim SGSTAmountWithMultiple As Double = 0
    Dim CessAmountWithMultiple As Double = 0

    Dim Ledger As String = Nothing
    Dim SelectedLedgerNames As String = Nothing
    Dim MonthName As String = Nothing
    ''' <summary>
    ''' An Integer field starts at zero, so it holds no real year until code assigns one.
    ''' </summary>
    Dim MonEndYear As Integer
    Dim Month_StartDate As String = Nothing
    Dim Month_EndDate As String = Nothing
    Dim Mon_Year As String = Nothing
    ''' <summary>
    ''' The list and the autocomplete collection are created with the form, so they start empty
    ''' rather than Nothing.
    ''' </summary>
    Dim lst As List(Of String) = New List(Of String)()
    Dim MySource As New AutoCompleteStringCollection()
    Dim msoffice As String = Nothing
    ''' <summary>
    ''' The row counter starts at zero for each new form instance.
    ''' </summary>
    Dim RCnt As Integer = 0
    Dim LedgersListName As String = Nothing
    Dim TrendLine_SheetName As String = Nothing
    Dim filename As String = Nothing
    Dim FinalFile_Path As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim Result As String = Nothing

    ''' <summary>
    ''' InitializeComponent creates every control, so any constructor code that touches a control
    ''' must come after this call or it will find Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
