' Part of the form class that declares its WithEvents controls (combo boxes, radio buttons, group
' boxes, a check box, labels, a button), two autocomplete sources with matching string lists, and
' two ledger name strings, then releases its component container on disposal.
Imports System.Data.OleDb
Imports System.Runtime.CompilerServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Frm_Specific_Expense_Ledgers
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers declared with Handles attach to these controls.
    ''' </summary>
    Friend WithEvents Cbo_LoadGroup As ComboBox
    Friend WithEvents Grp_Grouped As GroupBox
    Friend WithEvents Rb_Containing As RadioButton
    Friend WithEvents Rb_Parent As RadioButton
    Friend WithEvents Rb_Ledger As RadioButton
    Friend WithEvents Grp_SelectBy As GroupBox
    Friend WithEvents Cb_PrimaryGroupList As ComboBox
    Friend WithEvents Chk_PrimaryGroup As CheckBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Btn_QuickTip As Button

    ''' <summary>
    ''' These collections and lists are created empty once per form instance.
    ''' </summary>
    Dim MySource As New AutoCompleteStringCollection
    Dim lst As New List(Of String)
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection

    ''' <summary>
    ''' Both start as Nothing, so any code reading them must allow for the unset case.
    ''' </summary>
    Dim LedgerName As String = Nothing
    Dim ContainsLedger As String = Nothing

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if releasing the components throws.
        Try
            ' Components are released only on an explicit dispose, not from finalization, and only
            ' when the container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
