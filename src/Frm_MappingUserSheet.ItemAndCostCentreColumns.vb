' Makes sure no two target fields on the mapping form are set to the same sheet column, by
' trimming the column lists held in the form's combo boxes. Six SelectedIndexChanged handlers
' here, for quantity, rate, ledger item, category, cost-centre debit and cost centre, follow one
' pattern. Each clears ErrorProvider1, calls RestoreColumn with its own combo, and then removes
' the newly selected column text from the Items of every other field combo it names. The combos'
' Items collections are therefore shared state: what one handler removes from cb_Rate is no longer
' offered there, until something puts it back. A cleared selection throws at the first ToString,
' after RestoreColumn has run, and the empty Catch ends the handler quietly.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Transactions
Imports System.Net.WebRequestMethods
Imports System.Net.Mime.MediaTypeNames


Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the column chosen for quantity out of every other field's list, so one sheet column
    ''' cannot feed two fields. If quantity moves from column C to column D, C is put back in the
    ''' other lists and D is taken out.
    ''' </summary>
    Private Sub cb_Qty_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Qty.SelectedIndexChanged
        ' Clear removes every error mark this ErrorProvider shows on the form, not just one beside
        ' cb_Qty. It sits outside the Try, so it also runs when the selection was cleared and the
        ' rest of the handler stops early.
        ErrorProvider1.Clear()
        ' SelectedItem is Nothing after the selection is cleared to -1. The previous column is put
        ' back, then ToString throws, the empty Catch absorbs it, and no column is removed.
        Try
            ' RestoreColumn receives the combo itself and runs before the first ToString, so it is
            ' reached even when SelectedItem is Nothing. At this point SelectedItem already holds
            ' the new choice, because the handler runs after the index has changed.
            RestoreColumn(cb_Qty)
            ' Items.Remove finds the entry equal to the selected text and does nothing when there
            ' is none, so a list that already lost this column to another field's choice is left
            ' as it is. Only the first equal entry is removed on each call.
            cb_VchType.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_Qty.SelectedItem.ToString())
            ' Item name, UOM and rate lists lose the quantity column here, so none of those fields
            ' can be mapped to the column quantity reads from.
            cb_ItemName.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_Qty.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_Qty.SelectedItem.ToString())
            ' This is the last removal; cb_Qty is not in the sequence, so the chosen column stays
            ' in its own list and the combo keeps showing it. A field combo added to the form
            ' needs a line in this sequence and in each sibling handler, or these handlers leave
            ' its list untouched and its column can still be chosen there.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_Qty.SelectedItem.ToString())
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rate follows the same rule. If rate is set to column E, then E leaves every other field list
    ''' named below, cb_Qty included, so quantity can no longer be mapped to E. The column rate held
    ''' before is handed to RestoreColumn first.
    ''' </summary>
    Private Sub cb_Rate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Rate.SelectedIndexChanged
        ErrorProvider1.Clear()
        ' A Nothing selection puts the earlier column back, then ends the Try, removing nothing.
        Try
            ' This call runs ahead of every removal. It is passed cb_Rate explicitly, so it works
            ' on the rate field's state whatever the sender argument is.
            RestoreColumn(cb_Rate)
            ' Each line reads SelectedItem again, and cb_Rate is not one of the lists changed, so
            ' every call removes the same text. If any exception other than the Nothing case were
            ' thrown part way through, the removals already done would stay, the later ones would
            ' not run, and the empty Catch would undo nothing.
            cb_VchType.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_Rate.SelectedItem.ToString())
            ' This mirrors the quantity handler removing its column from cb_Rate. Between them,
            ' quantity and rate always end up on different columns.
            cb_Qty.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_Rate.SelectedItem.ToString())
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_Rate.SelectedItem.ToString())
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The ledger item field uses the same steps. RestoreColumn is called with cb_LedgerItem, and
    ''' then the new column is taken out of every other list named, including cb_Category and the
    ''' three cost-centre lists.
    ''' </summary>
    Private Sub cb_LedgerItem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LedgerItem.SelectedIndexChanged
        ' Error marks are cleared before any list changes, so a mark set on an earlier mapping
        ' does not stay beside a field whose choice has since moved.
        ErrorProvider1.Clear()
        ' With no selection the first ToString throws and the Catch ends it with nothing removed.
        Try
            ' This is reached with any selection, including none. A cleared selection fails only
            ' at the next line.
            RestoreColumn(cb_LedgerItem)
            ' Suppose every list starts with headers A to F and B is chosen here. After this
            ' sequence cb_VchType and the other lists named offer A, C, D, E and F, while
            ' cb_LedgerItem still lists all six and shows B.
            cb_VchType.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            ' Removing the column from cb_Rate and cb_Qty keeps the ledger item column apart from
            ' the numeric fields that the quantity and rate handlers also keep apart.
            cb_Rate.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
            ' After this line the ledger item column is in none of the lists named above. Only a
            ' later RestoreColumn or other code that refills Items can offer it again.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_LedgerItem.SelectedItem.ToString())
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rule for the category column: it leaves every other field list, and a column given up
    ''' by an earlier category choice is put back.
    ''' </summary>
    Private Sub cb_Category_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Category.SelectedIndexChanged
        ErrorProvider1.Clear()
        ' An empty selection makes the first ToString throw, and nothing is removed.
        Try
            ' RestoreColumn is passed cb_Category before SelectedItem is read, so even a category
            ' choice cleared to -1 reaches it.
            RestoreColumn(cb_Category)
            ' Lists from which this text is already gone, because another field took the column,
            ' are unchanged, since Remove on a missing entry does nothing.
            cb_VchType.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_Category.SelectedItem.ToString())
            ' cb_LedgerItem loses the category column here, and the ledger item handler removes
            ' its own column from cb_Category. Together these keep the two fields on separate
            ' columns whichever is chosen first.
            cb_LedgerItem.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_Category.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_Category.SelectedItem.ToString())
            ' This ends the category sequence. cb_Category is left out, so its own choice stays
            ' listed and selected.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_Category.SelectedItem.ToString())
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The cost-centre debit field uses the same pattern. Its column leaves cb_CCCredit and
    ''' cb_CostCentre as well as the voucher, ledger and party lists, so the debit cost-centre
    ''' column cannot also serve as the credit or general cost-centre column.
    ''' </summary>
    Private Sub cb_CCDebit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CCDebit.SelectedIndexChanged
        ' This runs before the Try, so the form's error marks are gone even when the handler ends
        ' at the first ToString.
        ErrorProvider1.Clear()
        ' When the selection is cleared to -1, ToString on Nothing throws and the Catch ends the
        ' handler with nothing removed.
        Try
            ' cb_CCDebit is passed as the field whose earlier column is handled, and the call
            ' comes before any Remove, so the new column is not yet missing from any list while it
            ' runs.
            RestoreColumn(cb_CCDebit)
            ' Every Remove here uses the text of the new selection, compared by equality with the
            ' list entries. If two lists held the same header text twice, only the first copy in
            ' each would go.
            cb_VchType.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            ' Here the general cost-centre list loses the debit column. The cost centre handler
            ' further down removes its own column from cb_CCDebit in return.
            cb_CostCentre.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_CCCredit.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_CCDebit.SelectedItem.ToString())
            ' Once this returns, the debit cost-centre column is offered only by cb_CCDebit among
            ' the lists named in this handler.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_CCDebit.SelectedItem.ToString())
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The general cost centre field uses the same steps. Its sequence names cb_CCDebit and
    ''' cb_CCCredit, matching the debit handler's removal from cb_CostCentre, so in both directions
    ''' these fields cannot share a column.
    ''' </summary>
    Private Sub cb_CostCentre_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CostCentre.SelectedIndexChanged
        ' Clearing every error mark first means a cost-centre choice also clears marks shown on
        ' unrelated fields.
        ErrorProvider1.Clear()
        ' A Nothing selection throws on the first ToString and the Catch ends it with nothing
        ' removed.
        Try
            ' As in every handler here, this is the only step that runs whatever the selection is.
            ' The removals below depend on a non-Nothing SelectedItem.
            RestoreColumn(cb_CostCentre)
            ' cb_CostCentre is not in this sequence, so the chosen column stays in its own list. A
            ' column given up by an earlier choice is put back first.
            cb_VchType.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            ' Both cost-centre split lists lose the general cost-centre column. Example: with cost
            ' centre on column G, cb_CCCredit and cb_CCDebit no longer offer G.
            cb_CCCredit.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_BuyerName.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_GSTIN.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_DelRecNoteNo.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_BatchNum.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_CostCentre.SelectedItem.ToString())
            ' This is the final removal. If the cost centre choice is later cleared, the handler
            ' stops at the first ToString, so no list is trimmed again until a real column is
            ' chosen.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_CostCentre.SelectedItem.ToString())
        Catch ex As Exception

        End Try
    End Sub

End Class
