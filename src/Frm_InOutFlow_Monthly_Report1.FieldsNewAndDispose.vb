' Holds this form's per-instance working state (array lists, string lists and two autocomplete
' collections, all created with the form), builds the designer controls in the constructor and
' releases the designer's component container when the form is disposed.
Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    Private AryLedgerName As New ArrayList

    Private TblName As String = Nothing, Tr_Bal As String = Nothing, Tr_Led As String = Nothing, LedgerName As String = Nothing

    Private lst As New List(Of String)()

    Dim MySource As New AutoCompleteStringCollection()

    Private lst1 As New List(Of String)()

    Dim MySource1 As New AutoCompleteStringCollection()

    Private Ary_ListOfCC As New ArrayList

    Private GrpSel As New ArrayList
    Private LedSel As New ArrayList
    Private ConSel As New ArrayList
    Private SelectedVoucher1 As New ArrayList
    Private SelectedVoucher2 As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose, not from a finalizer, and only
            ' when a container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, the base form is disposed even if releasing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

End Class
