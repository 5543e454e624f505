' Declares the form's list fields, its constructor and its disposal logic. Each ArrayList is
' created empty with every new form instance. The constructor only calls InitializeComponent, and
' Dispose releases the component container before the base form.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Dim Ary_SelectedCells As New ArrayList
    Dim Ary_ContraTransLedgers As New ArrayList


    ''' <summary>
    ''' These lists start empty for every form instance and hold no typed elements.
    ''' </summary>
    Dim Ary_RcptPymtsCashBankLedgers As New ArrayList
    Dim Ary_CrCapitalAcct4Ledegrs As New ArrayList
    Dim Ary_CashTransUnsecuredLoan4Ledgers As New ArrayList
    Dim Ary_FixedAssetsSoldDuringYearLedgers As New ArrayList
    Dim Ary_CashTransInvestment4Ledgers As New ArrayList
    Dim Ary_ExpensesThroughCash4Ledgers As New ArrayList
    Dim Ary_IncomeReceivedCash4Ledgers As New ArrayList


    Dim Ary_PaymentAndReceiptShtNames As New ArrayList
    Dim NoRecord_All As New ArrayList
    Dim Ary_ListOfLedgers As New ArrayList
    Dim ShtArrangement As New ArrayList

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Skips the container when it is Nothing or when disposing is False.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Inside Finally, so the base form is still disposed even if components.Dispose
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
