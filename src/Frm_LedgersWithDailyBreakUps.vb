' Declares a designer-generated Windows Forms class whose fields hold radio buttons, group boxes,
' check boxes, date pickers and a grid for choosing ledgers and a date range. The constructor
' builds the controls through InitializeComponent, and Dispose releases the designer's component
' container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_LedgersWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Chk_PrimaryGroup As CheckBox
    Friend WithEvents Rb_Containing As RadioButton
    Friend WithEvents Rb_Parent As RadioButton
    Friend WithEvents Rb_Ledger As RadioButton
    Friend WithEvents Grp_SelectBy As GroupBox
    Friend WithEvents Grp_Containing As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Rb_TallyGateway As RadioButton
    Friend WithEvents Grp_CustomPeriod As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Dtp_EndDate As DateTimePicker
    Friend WithEvents Dtp_StartDate As DateTimePicker
    Friend WithEvents Label6 As Label
    Friend WithEvents Rb_Custom As RadioButton
    Friend WithEvents DGV_ExtractMonthly As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn98 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn99 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn100 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn102 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn103 As DataGridViewTextBoxColumn
    Friend WithEvents Chk_IndexSheet As CheckBox

    ''' <summary>
    ''' These string fields start as Nothing, so any code that reads them before assigning must
    ''' handle Nothing.
    ''' </summary>
    Dim Selected_Item As String = Nothing
    Dim ContainsLedger As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim StartingDate As String = Nothing
    Dim lst As List(Of String) = New List(Of String)()

    Dim MySource As AutoCompleteStringCollection = New AutoCompleteStringCollection()

    ''' <summary>
    ''' InitializeComponent must run first, because every control field above stays Nothing until it
    ''' creates the control.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if components.Dispose throws.
        Try
            ' The container is released only on an explicit Dispose call, not during finalization,
            ' and only when it exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
