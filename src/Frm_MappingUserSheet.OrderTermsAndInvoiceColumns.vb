' Keeps five order and invoice column pickers on the mapping form exclusive, so that one sheet
' column can back only one field. When any of them changes, its handler first passes itself to
' RestoreColumn. Unless the placeholder entry was chosen, it then removes the chosen column's text
' from the item lists of the fifty other mapping combo boxes. A box's own list is never trimmed,
' and the five pickers here all trim one another. Nothing in these handlers adds an item back.
' Each handler has an empty Catch that ends it quietly on any exception and keeps the removals
' that already ran.
Imports System.Deployment.Application
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports WINCER_GRD
Imports WINCER_PF
Imports WINCER_Tab

Partial Public Class Frm_MappingUserSheet
    Inherits Form

    ''' <summary>
    ''' Fires on every change of cb_OrderDate's selected index, including changes made from code.
    ''' The removals below use the selected item's ToString text, so in the other lists they match
    ''' only items equal to that string.
    ''' </summary>
    Private Sub cb_OrderDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_OrderDate.SelectedIndexChanged
        ' With this empty Catch, a failure in one Remove skips all later ones without a message.
        ' Lists trimmed before the failure stay trimmed, so a partial pass is possible.
        Try
            ' Called before the placeholder test, so RestoreColumn sees every change of this box,
            ' including a switch back to the placeholder, and it runs before the new column is
            ' taken out of any other list.
            RestoreColumn(cb_OrderDate)
            ' The placeholder is matched by its exact text. An entry with any other spelling would
            ' count as a real column and be stripped from the other lists.
            If Not cb_OrderDate.SelectedItem = "------Please Select Column------" Then
                ' Items.Remove finds the value by equality and does nothing when it is absent, so
                ' lists that never had this column, or lost it earlier, are left as they are.
                ' Example: with only sheet columns A and B loaded, picking A here leaves B as the
                ' only column cb_VchType can still offer.
                cb_VchType.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_TransType.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                ' The order and invoice pickers are trimmed like the voucher fields, so the
                ' exclusion holds among all five handlers here: each one removes its column from
                ' the other four.
                cb_OrderNo.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                ' Because cb_BatchNum is a target, a column mapped as the order date is no longer
                ' offered as the batch number.
                cb_BatchNum.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_OrderDate.SelectedItem.ToString)
                ' This is the last target. Any new mapping combo box has to be added as a target
                ' in each handler here; a box left out keeps offering columns that other pickers
                ' already hold.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_OrderDate.SelectedItem.ToString)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Handles cb_TermsOfPayment with the same steps as the order-date handler. The target set
    ''' drops cb_TermsOfPayment and adds cb_OrderDate, so it still covers fifty boxes.
    ''' </summary>
    Private Sub cb_TermsOfPayment_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_TermsOfPayment.SelectedIndexChanged
        Try
            RestoreColumn(cb_TermsOfPayment)
            ' SelectedItem is typed Object, so this = is a late-bound comparison that needs Option
            ' Strict off. A selected string equal to the placeholder makes the test fail and skips
            ' the whole block.
            If Not cb_TermsOfPayment.SelectedItem = "------Please Select Column------" Then
                ' ToString is evaluated again for each removal rather than held in a local. The
                ' value removed is whatever SelectedItem holds at that call.
                cb_VchType.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_TransType.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                ' Including cb_OrderDate means a column given to terms of payment disappears from
                ' the order-date list, mirroring the order-date handler's removal from this one.
                cb_OrderDate.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
                ' If the sheet has two columns with the same header text, Remove deletes only the
                ' first matching entry in each list, so the second copy stays selectable
                ' elsewhere.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_TermsOfPayment.SelectedItem.ToString)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles cb_TermsOfDelivery. The steps match the two handlers above, with this box left out
    ''' of the targets and both cb_TermsOfPayment and cb_OrderDate among them.
    ''' </summary>
    Private Sub cb_TermsOfDelivery_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_TermsOfDelivery.SelectedIndexChanged
        Try
            ' Whatever RestoreColumn does for cb_TermsOfDelivery is finished before any removal
            ' begins, so the removals act on the lists as RestoreColumn leaves them.
            RestoreColumn(cb_TermsOfDelivery)
            ' If the selection is cleared to nothing, this test passes and the first ToString
            ' throws. The Catch then ends the handler before anything is removed.
            If Not cb_TermsOfDelivery.SelectedItem = "------Please Select Column------" Then
                ' Example: with columns A, B and C loaded, A picked in cb_OrderDate and then B
                ' picked here, cb_VchType ends up offering only C. cb_OrderDate still shows A but
                ' no longer lists B.
                cb_VchType.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_TransType.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                ' Trimming cb_TermsOfPayment means the two terms pickers cannot share a column,
                ' whichever of them is filled first.
                cb_TermsOfPayment.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
                ' After this line every other mapping box has lost the column. This box's own list
                ' is untouched, so its current selection remains in its list.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_TermsOfDelivery.SelectedItem.ToString)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles cb_BatchNum with the same three steps: RestoreColumn, the placeholder test, then
    ''' removal from the fifty other boxes.
    ''' </summary>
    Private Sub cb_BatchNum_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_BatchNum.SelectedIndexChanged
        Try
            RestoreColumn(cb_BatchNum)
            ' As in the other handlers, picking the placeholder only reaches RestoreColumn, and no
            ' list loses anything.
            If Not cb_BatchNum.SelectedItem = "------Please Select Column------" Then
                ' Every target box is visited even when it cannot contain the column, because
                ' Remove on an absent value is a no-op. That costs fifty lookups per change.
                cb_VchType.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_TransType.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                ' With cb_TermsOfDelivery trimmed, a batch-number column is no longer offered for
                ' terms of delivery, and the delivery handler does the same in return.
                cb_TermsOfDelivery.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_BatchNum.SelectedItem.ToString)
                ' No list is cleared or refilled here. Only the one matching entry leaves each
                ' list.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_BatchNum.SelectedItem.ToString)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles cb_InvoiceNum, the last of the five pickers. It follows the same sequence and leaves
    ''' its own list intact.
    ''' </summary>
    Private Sub cb_InvoiceNum_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_InvoiceNum.SelectedIndexChanged
        Try
            ' RestoreColumn receives cb_InvoiceNum before any removal, the same order every
            ' handler here uses.
            RestoreColumn(cb_InvoiceNum)
            ' Only the exact placeholder text skips the block. Any other selected value, including
            ' a blank column name, is removed from the other lists.
            If Not cb_InvoiceNum.SelectedItem = "------Please Select Column------" Then
                ' Example: if cb_BatchNum already holds column D, D is absent from this list. It
                ' cannot be chosen here, so this line never runs for D.
                cb_VchType.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_TransType.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                ' cb_BatchNum is a target, so the invoice-number and batch-number pickers exclude
                ' each other, just as every other pair among the five does.
                cb_BatchNum.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                ' cb_InvoiceDate is trimmed as well, so the invoice number and the invoice date
                ' must come from different sheet columns.
                cb_InvoiceDate.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
                ' Each target is named directly, so renaming or removing a mapping combo box means
                ' editing this block in all five handlers.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_InvoiceNum.SelectedItem.ToString)
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
