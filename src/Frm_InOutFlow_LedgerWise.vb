' Holds the form-level state of a Windows Forms window, and handles its construction and disposal.
' The constructor builds the designer-defined controls. Dispose releases the designer's component
' container and then lets the base form clean up.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.Logging
Imports WEL_Bal_Sheet_TB
Imports WEL_Bal_Sheet_TB.DateGroupBox
Imports WINCER_GRD

Partial Public Class Frm_InOutFlow_LedgerWise
    Inherits System.Windows.Forms.Form

    Dim AryLedgerName As New ArrayList
    Dim Mon_Year As String = Nothing
    Dim TblName As String = Nothing, Tr_Bal As String = Nothing, Tr_Led As String = Nothing
    Dim LedgerName As String = Nothing
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection
    Dim Ledger As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing
    Dim Ary_ListOfCC As New ArrayList
    Dim SheetFileName As String = Nothing
    Dim VchType As String = Nothing
    Dim GrpSel As New ArrayList
    Dim LedSel As New ArrayList
    Dim ConSel As New ArrayList
    Dim ContainsLedger As String = Nothing
    Dim SelectedVoucher1 As New ArrayList
    Dim SelectedVoucher2 As New ArrayList

    ''' <summary>
    ''' InitializeComponent has to run first so that the controls exist before any other code
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes MyBase.Dispose run even if disposing the component container
        ' throws.
        Try
            ' Components are released only on an explicit Dispose (disposing is True) and only
            ' when the designer created a container.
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
