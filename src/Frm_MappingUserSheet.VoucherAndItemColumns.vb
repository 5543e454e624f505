' Keeps the mapping form's field dropdowns from offering a column that another field has already
' taken, by editing the dropdowns' own item lists. Each of the six handlers here runs the same
' steps. It clears ErrorProvider1, calls RestoreColumn with the dropdown that changed, then
' removes that dropdown's selected text from a fixed sequence of other dropdowns. All of this runs
' inside a Try whose Catch is empty. No separate record of which column belongs to which field is
' kept here, so the Items collections themselves are the shared state. Each handler relies on
' RestoreColumn finishing before its removals start.
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the column picked for the date field from being mapped to any other field by taking it
    ''' out of every other field's list. Picking a different date column later puts the earlier one
    ''' back into the other lists.
    ''' </summary>
    Private Sub cb_SelectDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_SelectDate.SelectedIndexChanged
        ' Runs outside the Try, so stale validation marks disappear whenever the date mapping
        ' changes, even if the pruning below stops early.
        ErrorProvider1.Clear()

        ' Exceptions are caught and dropped without a message. When the selection is cleared,
        ' SelectedIndex is -1 and SelectedItem is Nothing, so the first ToString call throws.
        ' RestoreColumn has already run by then, so nothing new is removed. A list bound through
        ' DataSource makes Items.Remove throw, which also skips every list after it.
        Try
            ' Gets only the dropdown that changed and runs before any Remove below. If
            ' RestoreColumn puts back a column equal to the new pick, the removals that follow
            ' take it out again.
            RestoreColumn(cb_SelectDate)
            ' Items.Remove looks for the first item equal to the chosen text and removes it; if
            ' the list no longer holds that text, for instance because another field's handler
            ' already took it, the call changes nothing. With string items the match is exact and
            ' case-sensitive, so "Date" does not remove "date". Example: if every list holds
            ' "Date", "VchNo" and "Amount", picking "Date" here leaves cb_VchNumber with "VchNo"
            ' and "Amount".
            cb_VchNumber.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_VchType.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            ' cb_RefName was already pruned earlier in this sequence, so this second call removes
            ' something only if that list held the chosen text twice.
            cb_RefName.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_SelectDate.SelectedItem.ToString())
            ' cb_SelectDate is not in this sequence, so the date list keeps the chosen column as
            ' its own selected item.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_SelectDate.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This does the same pruning for the ledger-name column. Every field's list except this one
    ''' loses the chosen column, so a column mapped here cannot also be mapped elsewhere. The
    ''' earlier pick is put back when the choice changes.
    ''' </summary>
    Private Sub cb_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LedgerName.SelectedIndexChanged
        ' Cleared before the Try so that old error marks go away on every change of the
        ' ledger-name mapping, including a change to no selection.
        ErrorProvider1.Clear()
        Try
            ' Passing cb_LedgerName tells RestoreColumn which field's earlier pick to deal with;
            ' the removals below assume that has already happened.
            RestoreColumn(cb_LedgerName)
            ' The sequence covers the other field dropdowns but leaves out both cb_LedgerName and
            ' cb_SelectDate, so the chosen ledger column can still be picked in the date list.
            cb_VchNumber.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_VchType.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_LedgerName.SelectedItem.ToString())
            ' After this last call, the chosen text can still appear in cb_LedgerName, in
            ' cb_SelectDate, and in any list that held it more than once, because each Remove
            ' takes out one occurrence.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_LedgerName.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This does the same pruning for the voucher-type column, again leaving its own list alone.
    ''' Like the other handlers, it puts the earlier pick back first.
    ''' </summary>
    Private Sub cb_VchType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_VchType.SelectedIndexChanged
        ' Runs first and unconditionally, so any error icon set by earlier validation is gone
        ' before the voucher-type lists are edited.
        ErrorProvider1.Clear()

        ' If the voucher-type dropdown is cleared, the ToString call on a Nothing SelectedItem
        ' throws here and is silently caught, after RestoreColumn has already run.
        Try
            ' Must come before the removals. If the order were reversed, a restored column equal
            ' to the new pick would end up back in the other lists.
            RestoreColumn(cb_VchType)
            ' As in the other handlers, cb_SelectDate and the dropdown that changed are not
            ' pruned. Every other field list in this sequence loses one occurrence of the chosen
            ' voucher-type column.
            cb_VchNumber.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_VchType.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_VchType.SelectedItem.ToString())
            ' Lists after a throwing Remove would be skipped, so a column can end up taken out of
            ' only the lists that come first in this sequence.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_VchType.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles the voucher-number field with the same restore-then-remove steps as the other
    ''' handlers. Example: after "No" and then "Ref" are picked here, RestoreColumn handles "No"
    ''' first, then "Ref" is removed from cb_VchType, cb_LedgerName and the rest. cb_VchNumber and
    ''' cb_SelectDate are left as they are.
    ''' </summary>
    Private Sub cb_VchNumber_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_VchNumber.SelectedIndexChanged
        ' Clearing here, outside the Try, means a failure in the pruning never leaves an old error
        ' icon showing.
        ErrorProvider1.Clear()
        ' Empty Catch: a cleared selection or a Remove on a bound list ends the handler quietly,
        ' with the lists left as they were at that point.
        Try
            ' Hands over the voucher-number dropdown so its earlier pick is dealt with before the
            ' new one is removed anywhere.
            RestoreColumn(cb_VchNumber)
            ' The chosen text is computed again for each call; each call removes only the first
            ' equal item in that list and does nothing when none is found.
            cb_VchType.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_VchNumber.SelectedItem.ToString())
            ' After this handler, the chosen voucher-number column is still offered in
            ' cb_SelectDate, and in any list where it appeared twice.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_VchNumber.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This does the same pruning for the item-name column, with its own list left out. Once
    ''' removed, a column stays out of the other lists until another column is picked here.
    ''' </summary>
    Private Sub cb_ItemName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_ItemName.SelectedIndexChanged
        ' Runs before the Try, so error marks are cleared even when the item-name selection is
        ' emptied and the block stops at its first ToString call.
        ErrorProvider1.Clear()
        Try
            ' RestoreColumn gets cb_ItemName and completes first, so a column both restored and
            ' newly chosen here ends up out of the other lists.
            RestoreColumn(cb_ItemName)
            ' The sequence runs through every other field dropdown in this handler except
            ' cb_SelectDate, one Remove per list. cb_RefName appears twice in it.
            cb_VchType.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_ItemName.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_ItemName.SelectedItem.ToString())
            ' Because the lists are edited one by one with no undo, an exception before this line
            ' leaves the chosen item column out of the earlier lists and still present in the
            ' later ones.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_ItemName.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles the unit-of-measure field with the same restore-then-remove steps as the other
    ''' handlers. Example: if the lists hold "Qty", "Unit" and "Rate" and "Unit" is picked here,
    ''' then "Unit" goes from cb_Qty, cb_Rate and the rest. cb_UOM still shows it as its selection,
    ''' and cb_SelectDate still offers it.
    ''' </summary>
    Private Sub cb_UOM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_UOM.SelectedIndexChanged
        ' Clearing before any list changes means validation icons always reflect a state before
        ' this new unit-of-measure choice.
        ErrorProvider1.Clear()
        ' Any exception inside is swallowed, so the user gets no message if the unit-of-measure
        ' pruning stops part way.
        Try
            ' Called before the removals so that the earlier unit-of-measure pick is handled
            ' before the new one is taken out of the other lists.
            RestoreColumn(cb_UOM)
            ' Matching is by the text of the selected item, so lists that contain an equal string
            ' lose it. A list whose item only looks alike, with different case or spacing, keeps
            ' it.
            cb_VchType.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_UOM.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_UOM.SelectedItem.ToString())
            ' The last list in the sequence. A new column picked later in cb_UOM starts again from
            ' RestoreColumn before these same removals repeat.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_UOM.SelectedItem.ToString())

        Catch ex As Exception

        End Try

    End Sub

End Class
