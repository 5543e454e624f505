' Sets up the form through its designer-generated initialization and releases the designer's
' components when the form is disposed; the fields below are ArrayLists and counters kept for each
' form instance.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Math
Imports Microsoft.Office.Interop.Excel
Imports System.Management

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim Ary_SelectedCells As New ArrayList

    Dim TotalSht As New ArrayList
    Dim DB_MonthWiseShtNames As New ArrayList
    Dim Ary_Extract_SelectedLedgerName As New ArrayList
    Dim NoRecord_All As New ArrayList
    Dim LedgersCnt As Integer = 0
    Dim DB_ColumnarShtNameList As New ArrayList
    Dim RCnt As Integer = 0
    Dim totalCol As Integer = CInt(CStr(Nothing))
    Dim AryLedgerName As New ArrayList
    Dim Ary_PrimaryGroupLedgers As New ArrayList
    Dim Ary_Cond As New ArrayList
    Dim Ary_Cond1 As New ArrayList
    Dim Ary_Count As New ArrayList
    Dim Ary_Sum As New ArrayList
    Dim Ary_Avg As New ArrayList
    Dim Ary_Min As New ArrayList
    Dim Ary_Max As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when the designer created no components, so this check
            ' avoids a null dereference; cleanup runs only on an explicit dispose, not from a
            ' finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This call sits in Finally so the base cleanup still runs even if disposing the
            ' components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
