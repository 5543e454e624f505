' Five SelectedIndexChanged handlers, for the value date, entered-by, bill due date, voucher
' narration and ledger-wise narration combos, keep one spreadsheet header from being mapped to two
' voucher fields at once. Each handler follows the same sequence. It hands its own combo to
' RestoreColumn. Then, unless the placeholder entry is selected, it takes the chosen header text
' out of the Items lists of the fifty other field combos it names. Those Items collections are the
' state shared across handlers, so what any combo offers depends on the order of earlier picks.
' Any exception inside a handler is caught and dropped.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps each spreadsheet column mapped to at most one voucher field. Once a column is picked
    ''' for value date, its header text is removed from the list of every other field combo. This
    ''' combo's own list is left alone, so its selection stays in place. Picking a different column
    ''' here later puts the earlier one back into the other lists.
    ''' </summary>
    Private Sub cb_ValueDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_ValueDate.SelectedIndexChanged
        ' The Catch below is empty, so an exception from RestoreColumn or from any removal ends
        ' the handler without a message. Lists trimmed before the exception stay trimmed, and the
        ' rest are left untouched.
        Try
            ' RestoreColumn gets this combo before anything is removed, so whatever it changes in
            ' the lists happens ahead of the new header's removal. Picking the placeholder entry
            ' still runs this call, even though the block below is then skipped.
            RestoreColumn(cb_ValueDate)
            ' SelectedItem is typed Object, so this equality test with a String is late bound and
            ' compiles only with Option Strict Off. With nothing selected, SelectedItem is Nothing
            ' and no list changes: either this test stops the block, or the first ToString call
            ' does through the empty Catch.
            If Not (cb_ValueDate.SelectedItem = "------Please Select Column------") Then
                ' Items.Remove finds the entry with Equals, which for string items is an exact,
                ' case-sensitive match. It does nothing when the header is absent, so calling it
                ' on a combo that never listed the header, or already lost it, is harmless. Only
                ' the first matching entry goes, so if a list held the same header twice, one copy
                ' would still be offered. SelectedItem is read again on every line; every read
                ' gives the same value because this combo's own list is never among those edited.
                cb_VchType.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                ' Example: with sheet headers Date, Narration and Amount, choosing Date here takes
                ' Date out of cb_LedgerItem and the other forty-nine combos named in this block.
                ' Those combos keep Narration and Amount, while cb_ValueDate still lists all
                ' three.
                cb_LedgerItem.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_BillDueDate.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_VoucherNarration.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_LedgerWiseNarration.Items.Remove(cb_ValueDate.SelectedItem.ToString())

                ' This second run covers twenty-two more combos, and with the twenty-eight above
                ' it reaches every field combo the handlers name except cb_ValueDate itself. A
                ' combo added to the form has to be added to each handler's removals and given its
                ' own handler; otherwise a header picked elsewhere would still be offered in it.
                cb_GSTIN.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_DelRecDate.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_LRNo.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_TransporterNameReasonCode.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_DestinationBuyerDNDate.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_OrderNo.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_OrderDate.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_InvoiceNum.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                cb_InvoiceDate.Items.Remove(cb_ValueDate.SelectedItem.ToString())
                ' Nothing after the removals reselects or refreshes any combo. The only lasting
                ' effects are the edited Items lists and whatever RestoreColumn did.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_ValueDate.SelectedItem.ToString())

            End If

        Catch ex As Exception
        End Try



    End Sub
    ''' <summary>
    ''' Handles picks in the entered-by combo with the same two steps as the value date handler:
    ''' RestoreColumn first, then removal of the chosen header from the fifty combos named below.
    ''' Those combos include cb_ValueDate but not cb_EnteredBy itself.
    ''' </summary>
    Private Sub cb_EnteredBy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_EnteredBy.SelectedIndexChanged
        Try
            ' As in the other handlers, this runs on every selection change, including a change
            ' back to the placeholder, and before the placeholder test below.
            RestoreColumn(cb_EnteredBy)


            ' The placeholder text has to match the literal used in the other four handlers. If it
            ' differed in one handler, picking the placeholder there would try to remove the
            ' placeholder entry from every other list.
            If Not (cb_EnteredBy.SelectedItem = "------Please Select Column------") Then

                ' Example: if the sheet column Prepared By is chosen here, it leaves cb_VchType
                ' and the forty-nine other lists below. Choosing Checked By later first runs
                ' RestoreColumn for this combo, then removes Checked By the same way.
                cb_VchType.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_BillDueDate.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                ' This handler edits cb_ValueDate, and the value date handler edits cb_EnteredBy,
                ' so a header picked in either combo stops being offered by the other. The same
                ' pairwise coverage holds among all five handlers in this file.
                cb_ValueDate.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_EnteredBy.SelectedItem.ToString())

                ' These lines run in a slightly different order than in the value date handler.
                ' The order does not matter: each Remove touches a different combo, and none
                ' depends on another's result.
                cb_RefNo.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_VoucherNarration.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_LedgerWiseNarration.Items.Remove(cb_EnteredBy.SelectedItem.ToString())

                ' This second run of removals targets the same twenty-two combos as the second run
                ' in the other four handlers.
                cb_GSTIN.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_DelRecDate.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_LRNo.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_TransporterNameReasonCode.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_DestinationBuyerDNDate.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_OrderNo.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_OrderDate.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_InvoiceNum.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_InvoiceDate.Items.Remove(cb_EnteredBy.SelectedItem.ToString())
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_EnteredBy.SelectedItem.ToString())

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles the bill due date combo with the same RestoreColumn-then-remove sequence. Its fifty
    ''' targets exclude cb_BillDueDate and include the other four combos handled in this file.
    ''' </summary>
    Private Sub cb_BillDueDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_BillDueDate.SelectedIndexChanged
        Try
            ' This call runs before the removals, so if it throws, the empty Catch skips every
            ' removal and all fifty lists stay as they were.
            RestoreColumn(cb_BillDueDate)


            ' Only a real column name passes this test. Moving back to the placeholder leaves
            ' every list as RestoreColumn left it.
            If Not (cb_BillDueDate.SelectedItem = "------Please Select Column------") Then
                ' Each Remove matches by header text, not by index. The lists can therefore hold
                ' their items in different positions and counts without changing which entry is
                ' taken out.
                cb_VchType.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                ' Example: if Due Date is already picked in the value date combo, it cannot be
                ' picked here. The value date handler has already taken Due Date out of this list.
                cb_ValueDate.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_VoucherNarration.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_LedgerWiseNarration.Items.Remove(cb_BillDueDate.SelectedItem.ToString())

                ' These twenty-two removals mirror the second block in every sibling handler. To
                ' keep the one-field-per-column rule, a combo added to one handler's removals has
                ' to be added to all five.
                cb_GSTIN.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_DelRecDate.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_LRNo.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_TransporterNameReasonCode.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_DestinationBuyerDNDate.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_OrderNo.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_OrderDate.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_InvoiceNum.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_InvoiceDate.Items.Remove(cb_BillDueDate.SelectedItem.ToString())
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_BillDueDate.SelectedItem.ToString())

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles the voucher narration combo with the shared sequence. Among its fifty targets is
    ''' cb_LedgerWiseNarration, so one sheet column cannot serve as both the voucher narration and
    ''' the ledger-wise narration.
    ''' </summary>
    Private Sub cb_VoucherNarration_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_VoucherNarration.SelectedIndexChanged
        Try
            ' SelectedIndexChanged is raised after the selection has changed, so RestoreColumn
            ' sees this combo already holding the user's new pick.
            RestoreColumn(cb_VoucherNarration)
            ' The removals are skipped only for the placeholder. Any other item, including one
            ' picked by mistake, is removed at once from all fifty lists.
            If Not (cb_VoucherNarration.SelectedItem = "------Please Select Column------") Then

                cb_VchType.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_BillDueDate.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_ValueDate.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                ' Pairs with the ledger-wise handler, which removes its pick from
                ' cb_VoucherNarration. A column chosen in one narration combo therefore disappears
                ' from the other.
                cb_LedgerWiseNarration.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())

                ' This second run covers the twenty-two combos that follow the blank line in each
                ' handler.
                cb_GSTIN.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_DelRecDate.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_LRNo.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_TransporterNameReasonCode.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_DestinationBuyerDNDate.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_OrderNo.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_OrderDate.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_InvoiceNum.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_InvoiceDate.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_VoucherNarration.SelectedItem.ToString())

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles the ledger-wise narration combo: RestoreColumn first, then, for a real column,
    ''' removal of its header from the fifty other combos. Those include cb_VoucherNarration and
    ''' exclude cb_LedgerWiseNarration.
    ''' </summary>
    Private Sub cb_LedgerWiseNarration_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LedgerWiseNarration.SelectedIndexChanged
        Try
            ' This runs even when the user goes back to the placeholder, and in that case it is
            ' the only step taken.
            RestoreColumn(cb_LedgerWiseNarration)

            ' The handler fires on every selection change, including one made in code. Setting
            ' SelectedIndex programmatically therefore also strips the chosen header from the
            ' other lists.
            If Not (cb_LedgerWiseNarration.SelectedItem = "------Please Select Column------") Then

                ' Example: with two narration columns, Note and Line Note, choosing Line Note here
                ' removes it from cb_VoucherNarration. That combo can still offer Note, but no
                ' longer Line Note.
                cb_VchType.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_BillDueDate.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_ValueDate.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_VoucherNarration.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())

                ' This second block covers twenty-two combos and matches the second block of the
                ' other four handlers.
                cb_GSTIN.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_DelRecDate.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_LRNo.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_TransporterNameReasonCode.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_DestinationBuyerDNDate.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_OrderNo.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_OrderDate.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_InvoiceNum.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                cb_InvoiceDate.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())
                ' This is the last removal; control then leaves the Try. Because the Catch is
                ' empty, an exception anywhere above leaves no message or log.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_LedgerWiseNarration.SelectedItem.ToString())

            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
