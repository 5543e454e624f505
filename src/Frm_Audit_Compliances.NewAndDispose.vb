' Holds per-instance form state (three empty strings, several ArrayLists and integer counters at
' zero), builds the designer controls on construction, and releases the designer component
' container on disposal.
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim OB_Qty As String = ""
    Dim OB_Rate As String = ""
    Dim OB_Value As String = ""
    Dim Ary_SelectedWorkSheetNames As New ArrayList
    Dim Ary_SelectedCells As New ArrayList
    Dim EmptyStatus As New ArrayList
    Dim CountOfStockItems As Integer = 0
    Dim Ary_NegativeBal4Cash As New ArrayList
    Dim Ary_LedgersUnderExpenseVouchers As New ArrayList
    Dim Ary_LedgersUnderIncomeVouchers As New ArrayList
    Dim ActCnt As Integer = 0
    Dim NoRecord_All As New ArrayList
    Dim Ary_ListOfLedgers As New ArrayList
    Dim ShtArrangement As New ArrayList
    Dim LedgersCnt As Integer = 0

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on explicit disposal, not from a finalizer, and only
            ' when the container exists.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
