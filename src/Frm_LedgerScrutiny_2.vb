Partial Public Class Frm_LedgerScrutiny_2
    Dim CashInHandPymtRctShtName As String = Nothing
    Dim Ary_SelectedCells As New ArrayList
    Dim Ary_PaymentAndReceiptShtNames As New ArrayList
    Dim LedgerName1 As String = Nothing
    Dim Validation As String = Nothing
    ''' <summary>
    ''' Assigning Nothing to a Decimal or an Integer gives zero, so this field and
    ''' LedgerNameContainsGST_Count start at 0, not null.
    ''' </summary>
    Dim CalcPerc As Decimal = Nothing
    Dim Selected_Item As String = Nothing
    Dim OpBalance As String = Nothing
    Dim LedgerNameContainsGST As String = Nothing
    Dim LedgerNameContainsGST_Count As Integer = Nothing
    Dim Ledger As String = Nothing
    Dim SheetFileName As String = Nothing
    Dim msoffice As String = Nothing
    Dim StartDate1 As String = Nothing
    Dim EndDate1 As String = Nothing

    ''' <summary>
    ''' InitializeComponent creates the designer's controls, so any code that uses them must run
    ''' after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
