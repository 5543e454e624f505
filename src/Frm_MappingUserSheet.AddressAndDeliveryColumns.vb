' Keeps a sheet column that one of five field combos has claimed (cb_Address1, cb_Country,
' cb_StateName, cb_PlaceOfSupply, cb_DelRecNoteNo) out of the other mapping combos' lists. Each
' handler runs when its own combo's selection changes. It first calls RestoreColumn with that
' combo. Then, unless the placeholder was picked, it removes the chosen text from the item lists
' of its 50 sibling combos. The combos' Items collections are the only shared state: a handler
' edits every list but its own, so the pick stays visible at its source. Each handler runs inside
' a Try with an empty Catch, so a failure at any step silently skips the rest and can leave the
' lists partly updated.
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the column picked for Address out of every other field's list. This combo's own list
    ''' is never touched, so SelectedItem stays the same through all 50 Remove calls and the chosen
    ''' entry keeps showing here. Choosing a different column or the placeholder later puts the
    ''' earlier one back into the other lists.
    ''' </summary>
    Private Sub cb_Address_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_Address1.SelectedIndexChanged
        ' The Try also covers RestoreColumn, so an exception raised there skips every removal
        ' below without any message.
        Try
            ' The column mapped here before is put back into every other list first.
            RestoreColumn(cb_Address1)

            ' The placeholder is skipped so it stays in every list, and picking it removes
            ' nothing. This text must match the placeholder item exactly, or the placeholder is
            ' removed everywhere as if it were a column. With no selection SelectedItem is
            ' Nothing. The handler then throws before anything is removed, and the empty Catch ends
            ' it silently. This Object-to-String "=" compiles only with Option Strict Off.
            If Not (cb_Address1.SelectedItem = "------Please Select Column------") Then

                ' ObjectCollection.Remove matches by Equals, so this String finds the item with
                ' the same text. It removes only the first match and does nothing when the text is
                ' absent, so it never throws for a list that lacks the column.
                cb_VchType.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_Debit.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_CostCentre.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_PartyName.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_VoucherNarration.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_GSTIN.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_Address1.SelectedItem.ToString)

                ' Country, State name and Place of supply lose the column here as well. The five
                ' combos in this group therefore compete for columns with each other as much as
                ' with the rest of the form.
                cb_Country.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_DelRecNoteNo.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_Address1.SelectedItem.ToString)

                cb_OrderNo.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_Address1.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_Address1.SelectedItem.ToString)
                ' The order of these 50 calls has no effect on the result, because each one edits
                ' a different list. A new field combo can go anywhere in the block. It has to be
                ' added to every handler, and it needs a handler of its own, or it will share
                ' columns with these fields.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_Address1.SelectedItem.ToString)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same scheme as the Address handler, with cb_Country as the source. Its own list keeps the
    ''' pick, and the 50 siblings, which now include cb_Address1, lose it.
    ''' </summary>
    Private Sub cb_Country_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_Country.SelectedIndexChanged
        Try
            ' RestoreColumn runs before the placeholder test, so switching back to the placeholder
            ' still reaches it. It also runs before the removals, so the column being replaced is
            ' handled before the new one is taken out.
            RestoreColumn(cb_Country)
            ' Example: the sheet has columns A and B, and Address already holds B, so every
            ' sibling list shows the placeholder and A. Picking A here leaves Country's own list
            ' as placeholder and A. It strips A from cb_Address1, whose list drops from
            ' placeholder, A, B to placeholder and B, so Address keeps showing B.
            If Not (cb_Country.SelectedItem = "------Please Select Column------") Then

                cb_VchType.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_Debit.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_CostCentre.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_PartyName.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_VoucherNarration.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_GSTIN.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_Country.SelectedItem.ToString)

                ' cb_Address1 takes the slot that cb_Country had in the Address handler. Across
                ' all five handlers the targets are the other 50 combos and never the source.
                cb_Address1.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_DelRecNoteNo.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_Country.SelectedItem.ToString)

                cb_OrderNo.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_Country.SelectedItem.ToString)
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_Country.SelectedItem.ToString)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same scheme with cb_StateName as the source. Removal goes by text, so if two items in a list
    ''' share the same text, each call drops only the first of them.
    ''' </summary>
    Private Sub cb_StateName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_StateName.SelectedIndexChanged
        Try
            RestoreColumn(cb_StateName)
            ' The placeholder stays available in every list. Reselecting it here puts the
            ' previously chosen column back everywhere else.
            If Not (cb_StateName.SelectedItem = "------Please Select Column------") Then

                cb_VchType.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_Debit.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_CostCentre.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_PartyName.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_VoucherNarration.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_GSTIN.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_StateName.SelectedItem.ToString)

                ' cb_Address1 and cb_Country appear here and cb_StateName does not. This list
                ' differs from the Country handler's list by exactly that swap.
                cb_Address1.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_DelRecNoteNo.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_StateName.SelectedItem.ToString)

                cb_OrderNo.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_StateName.SelectedItem.ToString)
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_StateName.SelectedItem.ToString)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same scheme with cb_PlaceOfSupply as the source. SelectedIndexChanged is also raised when
    ''' SelectedIndex or SelectedItem is set from code. Resetting this combo to the placeholder
    ''' programmatically therefore still runs RestoreColumn and skips the removals.
    ''' </summary>
    Private Sub cb_PlaceOfSupply_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_PlaceOfSupply.SelectedIndexChanged
        Try
            RestoreColumn(cb_PlaceOfSupply)
            ' A selection of Nothing fails in the same way as in the other handlers. Nothing is
            ' removed and no message is shown.
            If Not (cb_PlaceOfSupply.SelectedItem = "------Please Select Column------") Then

                ' SelectedItem.ToString is read again for each call. Every call gets the same text
                ' only because none of them touches cb_PlaceOfSupply's own list.
                cb_VchType.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_Debit.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_CostCentre.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_PartyName.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_VoucherNarration.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_GSTIN.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_Address1.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                ' After these three calls, none of the other address-area combos can offer the
                ' column chosen for Place of supply.
                cb_StateName.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_DelRecNoteNo.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)

                cb_OrderNo.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_PlaceOfSupply.SelectedItem.ToString)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same scheme with cb_DelRecNoteNo as the source. Its targets include cb_PlaceOfSupply and the
    ''' other address-area combos, so the delivery note number cannot share a column with any of
    ''' them.
    ''' </summary>
    Private Sub cb_DelRecNoteNo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cb_DelRecNoteNo.SelectedIndexChanged
        Try
            ' Passing the combo itself, rather than its text, lets RestoreColumn act on this field
            ' while the new selection is already in place.
            RestoreColumn(cb_DelRecNoteNo)
            ' With the placeholder picked, the handler does only what RestoreColumn does. This
            ' leaves the field unmapped and frees its earlier column for the siblings.
            If Not (cb_DelRecNoteNo.SelectedItem = "------Please Select Column------") Then

                cb_VchType.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_LedgerName.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_Debit.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_LedgerItem.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_CostCentre.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_PartyName.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_EnteredBy.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_VoucherNarration.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_GSTIN.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_Address1.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_Country.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                ' cb_PlaceOfSupply now sits among the delivery-related combos, because the source
                ' combo cb_DelRecNoteNo is the one left out of this group.
                cb_PlaceOfSupply.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_LRNo.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)

                cb_OrderNo.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_TermsOfPayment.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
                ' After this call the column is gone from all 50 siblings. In this group it
                ' remains only in cb_DelRecNoteNo's own list, which still shows it as the selected
                ' item.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_DelRecNoteNo.SelectedItem.ToString)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
