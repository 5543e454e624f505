' Creates the form's shared lists and autocomplete collections with each instance, builds the
' designer controls in the constructor, and on disposal releases the designer component container
' before the base form cleans up.
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim NoRecord_All As New ArrayList
    Dim NoRecord_Spe As New ArrayList
    Dim Ary_SelectedWorkSheetNames As New ArrayList
    Dim Ary_SelectedCells As New ArrayList
    Dim SelectedVoucher As New ArrayList
    Dim SelectedVoucher1 As New ArrayList
    Dim SelectedVoucher2 As New ArrayList
    Dim GrpSel As New ArrayList
    Dim LedSel As New ArrayList
    Dim ConSel As New ArrayList
    Dim lst As New List(Of String)
    Dim MySource As New AutoCompleteStringCollection
    Dim lst1 As New List(Of String)
    Dim MySource1 As New AutoCompleteStringCollection

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False, the managed components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Because this is in Finally, the base form is disposed even if releasing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
