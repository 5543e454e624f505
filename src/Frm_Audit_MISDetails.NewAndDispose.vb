' Holds the form's per-instance working lists, counters and text fields, the constructor that
' builds the form, and disposal that releases the designer's component container before the base
' form cleans up.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

#Region "Variable Declaration"

    ''' <summary>
    ''' Each list is created with the form, so every new form instance starts with its own empty
    ''' lists.
    ''' </summary>
    Dim Ary_FixedAssetsLedgers As New ArrayList
    Dim Ary_FixedAssetsSoldDuringYearLedgers As New ArrayList
    Dim Ary_LoansRepaymentsLedgers As New ArrayList
    Dim Ary_SalaryPayableLedgers As New ArrayList
    Dim Ary_BadDebtorsLedgers As New ArrayList
    Dim Ary_InterestLateFeeLedgers As New ArrayList
    ''' <summary>
    ''' The counters and the percentage start at zero for each form instance.
    ''' </summary>
    Dim ActCnt As Integer = 0
    Dim LedgerNameContainsGST_Count As Integer = 0
    Dim CalcPerc As Decimal = 0
    Dim NoRecord_All As New ArrayList
    Dim Ary_ListOfLedgers As New ArrayList
    Dim Ledger As String = Nothing, Tr_Led As String = Nothing, Tr_Bal As String = Nothing, Org As String = Nothing
    Dim LedgerName1 As String = Nothing, LedgerName2 As String = Nothing
    Dim ShtArrangement As New ArrayList
    Dim LedgersCnt As Integer = 0

#End Region

    ''' <summary>
    ''' The form's controls exist only after InitializeComponent runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            ' When disposing is False, this is the finalizer path, so managed components are
            ' skipped.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
