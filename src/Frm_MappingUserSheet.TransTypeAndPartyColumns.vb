' Keeps five column drop-downs on the mapping form mutually exclusive: when one of them picks a
' sheet column, that column's text is removed from fifty other lists, so the same column is not
' offered to two fields. Each handler runs the same sequence. First it calls RestoreColumn for the
' list that changed. Then, unless the placeholder entry was chosen, it removes the newly selected
' text from the other lists. The combo boxes' item collections are the only shared state, and
' nothing here adds items back except through RestoreColumn. Any exception ends a handler
' silently, leaving whatever removals already happened in place.
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every change of this list's selected index, whether the user picks an entry or code
    ''' sets SelectedIndex, so refilling or resetting the list elsewhere also triggers it. Example:
    ''' picking a column "Type" calls RestoreColumn, then deletes "Type" from the fifty lists below.
    ''' Switching later to "Mode" repeats the cycle with "Mode".
    ''' </summary>
    Private Sub cb_TransType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_TransType.SelectedIndexChanged
        ' An exception from RestoreColumn, the placeholder test or any Remove call goes to the
        ' empty Catch. The handler then returns with no message, lists already handled keep their
        ' removal, and the remaining lists stay untouched.
        Try

            ' The column this field held before goes back to every other list.
            RestoreColumn(cb_TransType)

            ' Choosing the placeholder skips every removal, so the placeholder entry stays in all
            ' lists and any number of fields can be left unmapped. If nothing is selected,
            ' SelectedItem is Nothing and the handler reaches the Catch before any Remove runs.
            If Not cb_TransType.SelectedItem = "------Please Select Column------" Then

                ' ComboBox.ObjectCollection.Remove deletes the first item equal to the given text
                ' and does nothing when the text is absent. Lists that never held the column, or
                ' already lost it, therefore need no check. If a list holds the same text twice,
                ' one copy survives each call.
                cb_VchType.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_TransType.SelectedItem.ToString)
                ' The Remove calls run in a fixed order but each targets a different list, and
                ' none of them reads a value set by another.
                cb_LedgerWiseNarration.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_TransType.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_TransType.SelectedItem.ToString)
                ' Last of the fifty lists. A field list added to the form needs a Remove line in
                ' this run and in each of the other handlers. Without it, that list would keep
                ' offering columns the other fields have taken.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_TransType.SelectedItem.ToString)


            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Buyer-name field, same restore-then-remove sequence. Here cb_TransType joins the removal run
    ''' and cb_BuyerName drops out, because a handler never removes the selection from its own list.
    ''' </summary>
    Private Sub cb_BuyerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_BuyerName.SelectedIndexChanged
        Try
            ' Called before the placeholder test, so RestoreColumn runs even when the placeholder
            ' is chosen. Only the removals depend on what was picked.
            RestoreColumn(cb_BuyerName)

            ' Picking the placeholder is how this field is unmapped. The If skips all removals,
            ' and the lists are left as RestoreColumn made them.
            If Not cb_BuyerName.SelectedItem = "------Please Select Column------" Then
                ' SelectedItem.ToString is evaluated afresh on every line. cb_BuyerName is not in
                ' this run, so its selection cannot shift between calls and all fifty Remove calls
                ' use the same text.
                cb_VchType.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                ' cb_TransType is in this run, while the transaction-type handler removes from
                ' cb_BuyerName in turn. A column taken by either field therefore disappears from
                ' the other's list, and the exclusion works both ways.
                cb_TransType.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_BuyerName.SelectedItem.ToString)
                ' After this last removal, cb_BuyerName is the only one of the lists named here
                ' that still offers the chosen column, unless RestoreColumn puts it back
                ' somewhere.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_BuyerName.SelectedItem.ToString)


            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reference-number field, same sequence. Example: if cb_BuyerName already took column "Ref",
    ''' the buyer-name handler removed "Ref" from cb_RefNo. The user opening this list is therefore
    ''' not offered "Ref" at all.
    ''' </summary>
    Private Sub cb_RefNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_RefNo.SelectedIndexChanged
        Try
            ' Each handler passes only its own combo box to RestoreColumn. Whatever RestoreColumn
            ' does for the other lists, it is driven by cb_RefNo alone here.
            RestoreColumn(cb_RefNo)

            ' The placeholder literal is written out separately in all five handlers and must
            ' match the placeholder entry in the lists exactly. If the list entry's text changed
            ' and these copies did not, choosing the placeholder would remove it from fifty lists
            ' like any column.
            If Not cb_RefNo.SelectedItem = "------Please Select Column------" Then

                ' Every call below removes the same text. The run covers the fifty lists that are
                ' not cb_RefNo, in the same order as the other handlers apart from the swapped-in
                ' entry.
                cb_VchType.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_TransType.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_RefNo.SelectedItem.ToString)
                ' cb_BuyerName appears here and cb_RefNo does not. A column picked for the
                ' reference number is withdrawn from the buyer-name list, mirroring the buyer-name
                ' handler's removal from cb_RefNo.
                cb_BuyerName.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_RefNo.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_RefNo.SelectedItem.ToString)
                ' The run ends with the same list as every other handler. Any list that should be
                ' kept exclusive with this field must appear in this block.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_RefNo.SelectedItem.ToString)


            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Instrument-number field, same sequence. Its removal run lists cb_RefNo where the
    ''' reference-number handler lists cb_InstNo, so the two fields cannot share a column through
    ''' these lists.
    ''' </summary>
    Private Sub cb_InstNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_InstNo.SelectedIndexChanged
        Try
            ' The fifty lists below are only ever reduced in this handler. Any column that must
            ' become available again when cb_InstNo changes selection can only come back through
            ' this call.
            RestoreColumn(cb_InstNo)

            ' When the placeholder is picked, the handler ends right after RestoreColumn, leaving
            ' cb_InstNo unmapped. No other list is changed by the block below.
            If Not cb_InstNo.SelectedItem = "------Please Select Column------" Then

                ' If the selected text is already missing from a list, for example because another
                ' field took the same column first, Remove leaves that list unchanged and the loop
                ' carries on.
                cb_VchType.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_TransType.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_InstNo.SelectedItem.ToString)
                ' cb_RefNo takes the slot this handler's own list holds in the other runs. The run
                ' stays at fifty lists, each list except the one that fired.
                cb_RefNo.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_InstNo.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_InstNo.SelectedItem.ToString)
                ' Once this finishes, the column chosen for the instrument number remains
                ' selectable only in cb_InstNo among the lists named here.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_InstNo.SelectedItem.ToString)


            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Party-name field, same sequence. Example: choosing "Party" after "Customer" calls
    ''' RestoreColumn for cb_PartyName, then removes "Party" from the fifty lists. "Customer" is not
    ''' re-added by any line in this handler.
    ''' </summary>
    Private Sub cb_PartyName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_PartyName.SelectedIndexChanged
        Try
            ' Must run before the removals. The text removed below is read from the new selection,
            ' while RestoreColumn is the only call here that can act on what the field held
            ' before.
            RestoreColumn(cb_PartyName)

            ' Same literal comparison as the other handlers. Selecting the placeholder stops the
            ' handler after RestoreColumn, so the placeholder itself is never stripped from any
            ' list.
            If Not cb_PartyName.SelectedItem = "------Please Select Column------" Then

                ' A failure partway through this run, for example in a list's Remove, stops the
                ' remaining lines. Lists above the failing line lose the column and the ones below
                ' keep it, with nothing reported.
                cb_VchType.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_ItemName.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_BillType.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_PartyName.SelectedItem.ToString)
                ' cb_TransType is included, so a column given to the party name is no longer
                ' offered for the transaction type. The transaction-type handler likewise removes
                ' from cb_PartyName.
                cb_TransType.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_GSTIN.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_PartyName.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_PartyName.SelectedItem.ToString)
                ' Final removal. Together with the four handlers above, it keeps each of these
                ' five fields' chosen columns out of the fifty lists named in its run.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_PartyName.SelectedItem.ToString)


            End If

        Catch ex As Exception

        End Try
    End Sub
End Class
