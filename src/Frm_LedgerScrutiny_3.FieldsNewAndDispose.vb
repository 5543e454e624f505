' Holds the form's lists of ledgers grouped by category, plus lists of sheet names and selected
' cells, each created empty with the form, along with the constructor and a Dispose override that
' releases components before base cleanup.
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim Ary_LongPendingStaffAdvancesLedgers As New ArrayList
    ''' <summary>
    ''' Each ArrayList field is initialised during construction, before the constructor body runs,
    ''' so none is Nothing when other code adds to it.
    ''' </summary>
    Dim Ary_LoansRepaymentsLedgers As New ArrayList
    Dim Ary_InterestLateFeeLedgers As New ArrayList
    Dim Ary_TDSLiabilityDuringYearLedgers As New ArrayList
    Dim Ary_FixedAssetsSoldDuringYearLedgers As New ArrayList
    Dim Ary_FixedAssetsPurchasedDuringYearLedgers As New ArrayList
    Dim Ary_SalaryPayableLedgers As New ArrayList
    Dim Ary_BadDebtorsLedgers As New ArrayList
    Dim Ary_SalesAccountLedgers As New ArrayList
    Dim Ary_SuspenseAccountLedgers As New ArrayList
    Dim Ary_SundryDebtorsLedgers As New ArrayList
    Dim Ary_SundryCreditorsLedgers As New ArrayList
    Dim Ary_FixedAssetsLedgers As New ArrayList
    Dim Ary_RcptPymtsCashBankLedgers As New ArrayList
    Dim Ary_CrCapitalAcct4Ledegrs As New ArrayList
    Dim Ary_CashTransUnsecuredLoan4Ledgers As New ArrayList

    Dim Ary_IncomeReceivedCash4Ledgers As New ArrayList


    Dim Ary_GSTLiabilities4Ledgers As New ArrayList

    Dim Ary_InvestmentHavingCash4Ledgers As New ArrayList

    Dim Ary_ExpensesThroughCash4Ledgers As New ArrayList

    Dim Ary_SundryDebtorsCB4Ledgers As New ArrayList


    Dim Ary_SheetNamesFromLedgersOption As New ArrayList
    Dim Ary_SelectedCells As New ArrayList


    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The Nothing check skips disposal when no components were assigned.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Sitting in Finally, base cleanup still runs if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
