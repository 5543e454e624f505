' Defines a Windows Forms form whose constructor runs InitializeComponent and whose Dispose
' override releases the components container before the base form cleans up. The other fields are
' per-instance lists, autocomplete collections and strings that start empty or Nothing.
Imports System.Data.OleDb
Imports WINCER_PF
Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    Dim AryLedgerName As New ArrayList
#Region "Fill Account Or Group Names To Report Filter "

    'Month & Year Variable
    Private Mon_Year As String = Nothing

    Private TblName As String = Nothing
    Private Tr_Bal As String = Nothing
    Private Tr_Led As String = Nothing

    Private LedgerName As String = Nothing
    Dim lst As New List(Of String)()
    Dim MySource As New AutoCompleteStringCollection()
    Dim lst1 As New List(Of String)()
    Dim MySource1 As New AutoCompleteStringCollection()

    Dim Ledger As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

#Region "Fill Cost Centre"
    Dim Ary_ListOfCC As New ArrayList
    Dim SheetFileName As String = Nothing
    Dim VchType As String = Nothing
    Dim GrpSel As New ArrayList
    Dim LedSel As New ArrayList
    Dim ConSel As New ArrayList
    Dim ContainsLedger As String = Nothing
#End Region
    Dim SelectedVoucher1 As New ArrayList
    Dim SelectedVoucher2 As New ArrayList
#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing a component throws, so the
        ' form's own resources are still released.
        Try
            ' Components are released only on an explicit Dispose call, not from a finalizer, and
            ' only when the container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

End Class
