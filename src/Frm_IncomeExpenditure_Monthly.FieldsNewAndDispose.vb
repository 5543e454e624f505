' Holds a Windows Forms window's per-instance state (string slots, array lists, two string lists
' and two autocomplete collections), all starting empty or Nothing. The constructor builds the
' designer controls, and Dispose frees the designer component container before the base form
' cleans up.
Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim AryLedgerName As New ArrayList
    Dim TblName As String = Nothing, Tr_Bal As String = Nothing, Tr_Led As String = Nothing
    Dim lst As New List(Of String)()
    Dim MySource As New AutoCompleteStringCollection
    Dim lst1 As New List(Of String)()
    Dim MySource1 As New AutoCompleteStringCollection
    Dim StartDate1 As String = Nothing, EndDate1 As String = Nothing
    Dim Ary_ListOfCC As New ArrayList
    Dim SheetFileName As String = Nothing, VchType As String = Nothing
    Dim GrpSel As New ArrayList, LedSel As New ArrayList, ConSel As New ArrayList, ContainsLedger As String = Nothing
    Dim SelectedVoucher1 As New ArrayList, SelectedVoucher2 As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Dispose run even if freeing components throws.
        Try
            ' Components are freed only on explicit disposal, not from a finalizer, and only if
            ' the designer created them.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
