' Stops one sheet column from being mapped to two fields. When the user picks a column in one of
' six mapping boxes (cb_CCCredit, cb_BillType, cb_BWDebit, cb_RefName, cb_BWCredit,
' cb_CreditPeriod), that box's handler removes the column's text from the choice lists of the
' other mapping boxes on the form. Every handler runs the same three steps in the same order:
' clear ErrorProvider1, call RestoreColumn with its own box, then remove the chosen text one box
' at a time. The only state the handlers share is each combo box's Items collection, so a pick in
' any handler narrows the lists that all the other boxes offer. Each handler names its target
' boxes by hand, so a new mapping box has to be added to every handler, and any exception raised
' during the removals is caught and dropped without a message.
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the sheet column chosen in cb_CCCredit out of the choice lists of the mapping boxes
    ''' below, so one column cannot be mapped to two fields. cb_CCCredit's own list is left as is,
    ''' so the chosen column stays shown as its selection. Picking a different column later puts
    ''' the earlier one back into the other lists.
    ''' </summary>
    Private Sub cb_CCCredit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CCCredit.SelectedIndexChanged
        ' Clear removes every error that was set through ErrorProvider1, on whichever controls it
        ' was set, not only on this box. A new pick therefore also hides error icons shown beside
        ' other fields.
        ErrorProvider1.Clear()

        ' If cb_CCCredit has no selection, SelectedItem is Nothing and the first ToString call
        ' throws. The empty Catch then ends the handler quietly, so no list changes after
        ' RestoreColumn. Any removals done before an exception stay in place, and the ones after
        ' it are skipped.
        Try
            ' RestoreColumn is called with this box before any Remove runs. Whatever it does, it
            ' sees the lists before this handler takes the new choice out of them.
            RestoreColumn(cb_CCCredit)

            ''2nd column

            cb_VchType.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' Items.Remove compares each item to the chosen text by equality, so it only matches
            ' items that are strings equal to that text. It removes only the first match. A list
            ' that does not hold the text is left unchanged and no exception is raised. Example:
            ' if cb_VchNumber holds Date, Amount, Amount and Amount is picked here, one Amount
            ' remains.
            cb_VchNumber.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' The text is read again from SelectedItem for every call, so each Remove uses
            ' whatever cb_CCCredit has selected at that moment.
            cb_Credit.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' The order of these calls does not change the result, because each call edits a
            ' different box's list.
            cb_CostCentre.Items.Remove(cb_CCCredit.SelectedItem.ToString())

            ''3rd column

            cb_CCDebit.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' cb_BillType, cb_RefName, cb_BWDebit, cb_BWCredit and cb_CreditPeriod are all in this
            ' group. The handlers for those five boxes list cb_CCCredit in turn, so each of the
            ' six boxes hides its own pick from the other five.
            cb_BillType.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' A combo box that is not named anywhere in this handler keeps offering the chosen
            ' column.
            cb_ValueDate.Items.Remove(cb_CCCredit.SelectedItem.ToString())


            ''4rth column

            cb_BuyerName.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' cb_RefName already lost the text in the group above, so this Remove finds no match
            ' and leaves the list as it is.
            cb_RefName.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_CCCredit.SelectedItem.ToString())

            ''5th column

            cb_GSTIN.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' The tax and registration boxes in this group lose the text in the same way as the
            ' ledger and voucher boxes above.
            cb_GSTRegType.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_CCCredit.SelectedItem.ToString())

            ''6th column

            cb_DelRecNoteNo.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' Each group here holds the boxes under one of the handler's column comments. Every
            ' box in a group is handled the same way, whichever group it sits in.
            cb_DelRecDate.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_CCCredit.SelectedItem.ToString())

            ''7th column

            cb_BatchNum.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' This is the last group of targets. A new mapping box needs its own Remove line here
            ' and in each of the five handlers below, or the chosen column stays offered in that
            ' box.
            cb_InvoiceNum.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_CCCredit.SelectedItem.ToString())
            ' Once this line runs without an exception, every listed box has lost the chosen text.
            ' cb_CCCredit itself is not listed, so it keeps the text.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_CCCredit.SelectedItem.ToString())

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the same three steps with cb_BillType as the source. cb_BillType never appears among
    ''' its own targets, and cb_CCCredit now does. Example: if every list holds Date, Due, Amount
    ''' and Due is picked here, cb_CCCredit, cb_RefName, cb_GSTIN and the other listed boxes are
    ''' left with Date, Amount, while cb_BillType still shows all three.
    ''' </summary>
    Private Sub cb_BillType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_BillType.SelectedIndexChanged
        ' The error icons are cleared before any list changes, so a pick in cb_BillType also
        ' removes errors shown on the other fields.
        ErrorProvider1.Clear()

        ' With no selection in cb_BillType, the first SelectedItem.ToString throws and the Catch
        ' ends the handler. RestoreColumn has already run by then.
        Try
            ' RestoreColumn gets cb_BillType before this handler removes the new choice from any
            ' list.
            RestoreColumn(cb_BillType)

            ''2nd column

            cb_VchType.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_BillType.SelectedItem.ToString())

            ''3rd column

            cb_CCCredit.Items.Remove(cb_BillType.SelectedItem.ToString())
            ' cb_CCCredit is a target here, and the cb_CCCredit handler lists cb_BillType, so a
            ' column picked in either box disappears from the other's choices.
            cb_CCDebit.Items.Remove(cb_BillType.SelectedItem.ToString())
            ' cb_RefName is named here and again in the next group. Only the first call can find
            ' the text.
            cb_RefName.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_BillType.SelectedItem.ToString())


            ''4rth column

            cb_BuyerName.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_BillType.SelectedItem.ToString())
            ' The text was already taken out of cb_RefName in the group above, so this call finds
            ' nothing and changes nothing.
            cb_RefName.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_BillType.SelectedItem.ToString())

            ''5th column

            cb_GSTIN.Items.Remove(cb_BillType.SelectedItem.ToString())
            ' Every box from here to the end of the Try loses the text exactly as in the
            ' cb_CCCredit handler. The only difference is the source box.
            cb_GSTRegType.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_BillType.SelectedItem.ToString())

            ''6th column

            cb_DelRecNoteNo.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_BillType.SelectedItem.ToString())
            ' If any earlier Remove throws, this group and the next one never run, and their boxes
            ' keep the chosen text.
            cb_TermsOfDelivery.Items.Remove(cb_BillType.SelectedItem.ToString())

            ''7th column

            cb_BatchNum.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_BillType.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_BillType.SelectedItem.ToString())
            ' This is the last target of the cb_BillType handler. cb_BillType keeps its own list
            ' in full.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_BillType.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the same three steps with cb_BWDebit as the source and leaves cb_BWDebit's own list
    ''' unchanged. cb_BWCredit is a target here, and the cb_BWCredit handler lists cb_BWDebit. Once
    ''' a column is picked in either of the two boxes, the other box no longer offers it.
    ''' </summary>
    Private Sub cb_BWDebit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_BWDebit.SelectedIndexChanged
        ' The error icons are cleared first, the same as in the other handlers, before
        ' RestoreColumn and the removals.
        ErrorProvider1.Clear()


        ' An empty selection, or any other exception in the block, is swallowed by the empty
        ' Catch. Removals already made stay made.
        Try
            ' RestoreColumn is handed cb_BWDebit before any of this handler's removals run.
            RestoreColumn(cb_BWDebit)

            ''2nd column

            cb_VchType.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_BWDebit.SelectedItem.ToString())

            ''3rd column

            cb_CCCredit.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            ' cb_BillType loses the text here, and the cb_BillType handler above removes its own
            ' pick from cb_BWDebit. The two boxes can therefore never offer each other's current
            ' column.
            cb_BillType.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            ' cb_BWCredit is the only box in this group that is also the source of the next
            ' handler that lists cb_BWDebit back.
            cb_BWCredit.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_BWDebit.SelectedItem.ToString())


            ''4rth column

            cb_BuyerName.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            ' A second Remove on cb_RefName. The call in the group above has already taken the
            ' text out, so this one does nothing.
            cb_RefName.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_BWDebit.SelectedItem.ToString())

            ''5th column

            cb_GSTIN.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_BWDebit.SelectedItem.ToString())

            ''6th column

            cb_DelRecNoteNo.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_BWDebit.SelectedItem.ToString())

            ''7th column

            cb_BatchNum.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_BWDebit.SelectedItem.ToString())
            ' After this line, the column picked in cb_BWDebit is gone from every box the handler
            ' names.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_BWDebit.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the same three steps with cb_RefName as the source. Because cb_RefName is the source,
    ''' it is left out of both groups where the other handlers name it, so no box is named twice
    ''' here. Every other handler removes its pick from cb_RefName, and this handler removes its
    ''' pick from all of them.
    ''' </summary>
    Private Sub cb_RefName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_RefName.SelectedIndexChanged
        ' The error icons are cleared before RestoreColumn, as in the other five handlers.
        ErrorProvider1.Clear()
        ' If cb_RefName has no selection, the first ToString throws and the empty Catch skips
        ' every removal.
        Try
            ' RestoreColumn gets cb_RefName while none of the lists has yet lost the new choice in
            ' this handler.
            RestoreColumn(cb_RefName)

            ''2nd column

            cb_VchType.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_RefName.SelectedItem.ToString())

            ''3rd column

            cb_CCCredit.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_RefName.SelectedItem.ToString())
            ' cb_BillType, cb_BWDebit, cb_BWCredit and cb_CreditPeriod are targets here, together
            ' with cb_CCCredit above. A pick in cb_RefName is therefore hidden from each of the
            ' other five boxes this code handles.
            cb_BillType.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_BWCredit.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_RefName.SelectedItem.ToString())


            ''4rth column

            cb_BuyerName.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_RefName.SelectedItem.ToString())
            ' cb_RefName is missing between cb_EnteredBy and cb_InstNo because it is the source
            ' box here.
            cb_InstNo.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_RefName.SelectedItem.ToString())

            ''5th column

            cb_GSTIN.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_RefName.SelectedItem.ToString())

            ''6th column

            cb_DelRecNoteNo.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_RefName.SelectedItem.ToString())

            ''7th column

            cb_BatchNum.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_RefName.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_RefName.SelectedItem.ToString())
            ' The last target of the cb_RefName handler. cb_RefName's own list is never edited
            ' here.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_RefName.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs the same three steps with cb_BWCredit as the source. Example: if every list holds Date,
    ''' Party, Amount and Amount is picked here, cb_BWDebit, cb_Debit, cb_Credit and every other
    ''' listed box are left with Date, Party. cb_BWCredit still shows Date, Party, Amount with
    ''' Amount selected.
    ''' </summary>
    Private Sub cb_BWCredit_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_BWCredit.SelectedIndexChanged
        ErrorProvider1.Clear()

        ' If cb_BWCredit has no selection, SelectedItem is Nothing and the first ToString throws.
        ' The handler then ends with no list changed after RestoreColumn.
        Try
            ' RestoreColumn is handed cb_BWCredit first, before any of the removals below.
            RestoreColumn(cb_BWCredit)

            ''2nd column

            cb_VchType.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_BWCredit.SelectedItem.ToString())

            ''3rd column

            cb_CCCredit.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            ' cb_BWDebit is a target here, which mirrors the cb_BWDebit handler naming
            ' cb_BWCredit.
            cb_BWDebit.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_CreditPeriod.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_BWCredit.SelectedItem.ToString())


            ''4rth column

            cb_BuyerName.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            ' A repeat of the cb_RefName removal above. It finds no match and leaves the list
            ' unchanged.
            cb_RefName.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_BWCredit.SelectedItem.ToString())

            ''5th column

            cb_GSTIN.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_BWCredit.SelectedItem.ToString())

            ''6th column

            cb_DelRecNoteNo.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_BWCredit.SelectedItem.ToString())

            ''7th column

            cb_BatchNum.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_BWCredit.SelectedItem.ToString())
            ' After this last call, the column picked in cb_BWCredit is gone from every box this
            ' handler names.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_BWCredit.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The last of the six handlers. It follows the same order of steps, with cb_CreditPeriod as
    ''' the source, and cb_CreditPeriod is absent from its own target list. The other five handlers
    ''' each remove their pick from cb_CreditPeriod, and this one removes its pick from all five.
    ''' </summary>
    Private Sub cb_CreditPeriod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CreditPeriod.SelectedIndexChanged
        ' Clears every error set through ErrorProvider1 before the lists are edited.
        ErrorProvider1.Clear()

        ' Any exception inside the block, including the one thrown by ToString when nothing is
        ' selected, is caught and ignored. Removals made before it stay in place.
        Try
            ' RestoreColumn runs with cb_CreditPeriod before the new choice is taken out of any
            ' list.
            RestoreColumn(cb_CreditPeriod)

            ''2nd column

            cb_VchType.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_VchNumber.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_LedgerName.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_Debit.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_Credit.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_ItemName.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_UOM.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_Qty.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_Rate.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_LedgerItem.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_Category.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_CostCentre.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())

            ''3rd column

            cb_CCCredit.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_CCDebit.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_BillType.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_RefName.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_BWDebit.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            ' cb_BWCredit and cb_BWDebit both lose the text here, so the column picked in
            ' cb_CreditPeriod is offered by neither of them.
            cb_BWCredit.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_TransType.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_BillDueDate.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_PartyName.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_ValueDate.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())


            ''4rth column

            cb_BuyerName.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_EnteredBy.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            ' A second Remove on cb_RefName. The call in the group above has already taken the
            ' text out, so this one finds no match.
            cb_RefName.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_InstNo.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_VoucherNarration.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_LedgerWiseNarration.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())

            ''5th column

            cb_GSTIN.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_GSTRegType.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_Pan.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_VatTinNo.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_CSTNo.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_Address1.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_Country.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_StateName.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_PlaceOfSupply.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())

            ''6th column

            cb_DelRecNoteNo.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_DelRecDate.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_LRNo.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_TransporterNameReasonCode.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_DestinationBuyerDNDate.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_OrderNo.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_OrderDate.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_TermsOfPayment.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_TermsOfDelivery.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())

            ''7th column

            cb_BatchNum.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())
            ' After this line, the column picked in cb_CreditPeriod is missing from every box this
            ' handler names. Boxes not named in it keep the column.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_CreditPeriod.SelectedItem.ToString())

        Catch ex As Exception

        End Try
    End Sub


End Class
