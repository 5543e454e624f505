' A Windows Forms form whose class is split across partial files and marked as designer-generated.
' It declares grid columns, check boxes and text boxes as WithEvents fields, plus form-level
' strings, a list and an autocomplete collection. The constructor builds the controls, and Dispose
' releases the component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_LedgerVoucher
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses anywhere in this partial class bind to these controls'
    ''' events.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn19 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn24 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_OpBalClsBal As System.Windows.Forms.CheckBox
    Friend WithEvents Txt_Criteria As System.Windows.Forms.TextBox
    Friend WithEvents Txt_EndingPeriod As System.Windows.Forms.TextBox
    Friend WithEvents Txt_StartingPeriod As System.Windows.Forms.TextBox
    Friend WithEvents DataGridViewTextBoxColumn9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Chk_Vch_SelectAll As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' These strings start as Nothing, so any code reading them must allow for Nothing until
    ''' something assigns them.
    ''' </summary>
    Dim Ledger As String = Nothing
    Dim LedgerName As String = Nothing
    ''' <summary>
    ''' lst and MySource are created along with the form, so they are never Nothing after
    ''' construction.
    ''' </summary>
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()
    Dim SheetFileName As String = Nothing
    Dim TblName As String = Nothing
    Dim SpecifiedLedger As String = Nothing
    Dim Result1 As String = Nothing
    Dim LedgerName1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent runs first so the controls exist before anything else uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose still runs even if disposing components throws.
        Try
            ' The container is disposed only on an explicit Dispose (disposing is True) and only
            ' when it was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
