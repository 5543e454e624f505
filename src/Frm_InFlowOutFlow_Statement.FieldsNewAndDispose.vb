' Holds the form's per-instance collection fields, builds its controls in the constructor, and
' frees the designer component container on disposal.
Imports System.Data.OleDb
Imports System.Environment

Partial Public Class Frm_InFlowOutFlow_Statement
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim AryLedgerName As New ArrayList
    ''' <summary>
    ''' Each form instance gets its own empty collections, not shared with other instances.
    ''' </summary>
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection()
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection()
    Dim Ary_ListOfCC As New ArrayList
    Dim GrpSel As New ArrayList
    Dim LedSel As New ArrayList
    Dim ConSel As New ArrayList
    Dim SelectedVoucher1 As New ArrayList
    Dim SelectedVoucher2 As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally ensures the base form's Dispose still runs if disposing components throws.
        Try
            ' Components are released only on explicit disposal, not during finalization, and are
            ' skipped when null.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
