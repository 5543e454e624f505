' Declares the designer half of a Windows Forms form. It holds a tab control with an input page,
' radio buttons for choosing the period (one enabling a custom range with start and end date
' pickers), and two data grids with their text columns. Form-level fields keep a name, a row count
' with a list, and start and end dates as strings, all starting empty or zero. The constructor
' builds the controls, and Dispose releases the component container before the base form.
Imports T_CAAT.CLS_SalesRegisters

Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_SalesRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers written with Handles clauses bind to these controls; each field is
    ''' Nothing until it is assigned.
    ''' </summary>
    Friend WithEvents TabControl1 As System.Windows.Forms.CustomTabControl
    Friend WithEvents Input As TabPage
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents Grp_CustomPeriod As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents DGV_Display As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents Column5 As DataGridViewTextBoxColumn
    Friend WithEvents Column6 As DataGridViewTextBoxColumn
    Friend WithEvents Column7 As DataGridViewTextBoxColumn
    Friend WithEvents Column8 As DataGridViewTextBoxColumn
    Friend WithEvents Column9 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' A second grid, separate from DGV_Display, with its own column set including quantity, unit
    ''' and rate columns.
    ''' </summary>
    Friend WithEvents DGV_DisplayAllOrders As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents Column11 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents Quantity As DataGridViewTextBoxColumn
    Friend WithEvents Uom As DataGridViewTextBoxColumn
    Friend WithEvents Rate As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As DataGridViewTextBoxColumn
    Friend WithEvents Column12 As DataGridViewTextBoxColumn
    Friend WithEvents Column10 As DataGridViewTextBoxColumn
    Friend WithEvents ItemName As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn11 As DataGridViewTextBoxColumn

    Dim StockItemName As String = Nothing
    ''' <summary>
    ''' The running count starts at zero, and the ArrayList beside it is untyped, so anything added
    ''' must be cast when read back.
    ''' </summary>
    Dim TotRowCnt As Integer = 0
    Dim Ary_TotRowCnt As New ArrayList

    Dim msoffice As String = Nothing

    ''' <summary>
    ''' The period bounds are kept as strings rather than Date values, so any comparison or query
    ''' using them depends on the format written into them.
    ''' </summary>
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first, since every control field is Nothing before it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose itself even if disposing the container
        ' throws.
        Try
            ' The container is only disposed on an explicit Dispose call, not from the finalizer,
            ' and is skipped when it was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
