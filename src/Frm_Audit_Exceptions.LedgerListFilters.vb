Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>Set while ListOfLedgersDetails4Vouchers runs for journal vouchers alone.</summary>
    Private JournalVouchersOnly As Boolean = False

    ''' <summary>
    ''' The voucher view of the checked ledgers (ListOfLedgersDetails4Vouchers), keeping only
    ''' their Journal vouchers, as ListOfLedgersDetails4LedgersWithJournal does for the ledger view.
    ''' </summary>
    Private Sub ListOfLedgersDetails4VouchersWithJournal()
        JournalVouchersOnly = True
        Try
            ListOfLedgersDetails4Vouchers()
        Finally
            JournalVouchersOnly = False
        End Try
    End Sub

    ''' <summary>The ledger list sheet of the fixed-assets check keeps the fixed-asset ledgers alone.</summary>
    Private Sub FixedAssetsListOfLedgers()
        KeepListedLedgers(Ary_FixedAssetsPurchasedDuringYearLedgers)
    End Sub

    ''' <summary>The ledger list sheet of the debtors check keeps the debtor ledgers alone.</summary>
    Private Sub SundryDebtorsListOfLedgers()
        KeepListedLedgers(Ary_SundryDebtorsLedgers)
    End Sub

    ''' <summary>The ledger list sheet of the creditors check keeps the creditor ledgers alone.</summary>
    Private Sub SundryCreditorsListOfLedgers()
        KeepListedLedgers(Ary_SundryCreditorsLedgers)
    End Sub

    ''' <summary>The ledger list sheet of the sales check keeps the sales ledgers alone.</summary>
    Private Sub SalesAccountListOfLedgers()
        KeepListedLedgers(Ary_SalesAccountLedgers)
    End Sub

    ''' <summary>
    ''' On the ledger list sheet DisplayListOfLedgers leaves active (Name in column A from row 2),
    ''' deletes the rows of ledgers that are not in Ledgers: the other side of the vouchers.
    ''' </summary>
    Private Sub KeepListedLedgers(ByVal Ledgers As ArrayList)
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        If CStr(Sht.Range("A1").Value) = "No Records Found" Then Exit Sub
        Dim Keep As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each Led As Object In Ledgers
            Keep.Add(Led.ToString)
        Next
        Dim LastRow As Integer = Sht.UsedRange.Rows.Count
        For r As Integer = LastRow To 2 Step -1
            Dim LedName As String = CStr(Sht.Cells(r, 1).Value)
            If Not Keep.Contains(LedName) Then Sht.Rows(r).Delete()
        Next
        Sht.Range("A1").Select()
    End Sub

End Class
