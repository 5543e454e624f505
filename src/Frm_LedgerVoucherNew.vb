' Partial class of a Windows Form that declares grid columns, period text boxes, a ledger
' checklist and checkboxes, plus string fields that start out as Nothing. The constructor builds
' the controls, and Dispose releases the designer's component container before the base form
' disposes itself.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in the class attach to these controls' events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn16 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn17 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Txt_EndingPeriod As System.Windows.Forms.TextBox
    Friend WithEvents Txt_StartingPeriod As System.Windows.Forms.TextBox
    Friend WithEvents Chk_SelectLedger1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Chk_OBCB As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_Vch_SelectAll As CheckBox

    Dim Ledger As String = Nothing
    Dim LedgerName As String = Nothing
    ''' <summary>
    ''' The list and autocomplete collection are created empty when the form is constructed.
    ''' </summary>
    Dim lst As New List(Of String)()
    Dim MySource As New AutoCompleteStringCollection()
    Dim SheetFileName As String = Nothing
    Dim TblName As String = Nothing
    Dim SpecifiedLedger As String = Nothing
    Dim Result1 As String = Nothing
    Dim LedgerName1 As String = Nothing
    Dim ContainsLedger As String = Nothing
    Dim Tr_Bal As String = Nothing
    Dim Tr_Led As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent must run first, or the controls declared above stay Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components is Nothing when the designer added no components, and disposing is False
            ' during finalization, when managed objects must be left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally runs base disposal even if components.Dispose throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
