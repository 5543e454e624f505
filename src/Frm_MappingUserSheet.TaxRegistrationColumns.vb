' Keeps one spreadsheet column from being mapped to two fields, for five of the form's field combo
' boxes. When one of these boxes changes its pick, its handler first calls RestoreColumn.
' RestoreColumn puts the box's earlier column back into the lists of every other field box and
' records the new pick in PrevColumns. The handler then removes the new pick from the lists of the
' 50 other field boxes. PrevColumns is the only state shared between calls and is keyed by box, so
' each box restores only its own earlier pick. The placeholder entry is never removed or restored,
' and each handler swallows any exception in an empty Catch.
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

#Region "----Actions----"

    ' The column each field box held before its latest change, so it can be offered again elsewhere.
    Private PrevColumns As New Dictionary(Of System.Windows.Forms.ComboBox, Object)

    ''' <summary>
    ''' Puts the column that a box picked before its latest change back into the lists of every
    ''' other field box, then notes the box's new pick.
    ''' </summary>
    Private Sub RestoreColumn(owner As System.Windows.Forms.ComboBox)
        ' Column stays Nothing when the box has no entry yet, as on its first change; TryGetValue
        ' then returns False and nothing is restored.
        Dim column As Object = Nothing
        ' Three cases skip the restore: no earlier pick is recorded, the recorded pick is Nothing
        ' (stored when the box had no selection), or it is the placeholder, which the handlers
        ' never take out of any list and so must not be added a second time. For example, when
        ' GSTIN goes from "Col A" to "Col B", the stored "Col A" passes all three checks and is
        ' restored.
        If PrevColumns.TryGetValue(owner, column) AndAlso column IsNot Nothing AndAlso column.ToString <> "------Please Select Column------" Then
            ' These are the same 51 field boxes the handlers prune, owner included. Each handler
            ' removes from exactly these boxes minus itself, so a column goes back to the places
            ' it was taken from. A new field box must be added here and to each handler to keep
            ' this balance.
            For Each box As System.Windows.Forms.ComboBox In New System.Windows.Forms.ComboBox() {
                    cb_VchType, cb_VchNumber, cb_LedgerName, cb_Debit, cb_Credit, cb_ItemName, cb_UOM, cb_Qty, cb_Rate,
                    cb_LedgerItem, cb_Category, cb_CostCentre, cb_CCCredit, cb_CCDebit, cb_BillType, cb_RefName,
                    cb_BWDebit, cb_BWCredit, cb_CreditPeriod, cb_TransType, cb_BillDueDate, cb_PartyName, cb_ValueDate,
                    cb_BuyerName, cb_EnteredBy, cb_RefNo, cb_InstNo, cb_VoucherNarration, cb_LedgerWiseNarration,
                    cb_GSTIN, cb_GSTRegType, cb_Pan, cb_VatTinNo, cb_CSTNo, cb_Address1, cb_Country, cb_StateName,
                    cb_PlaceOfSupply, cb_DelRecNoteNo, cb_DelRecDate, cb_LRNo, cb_TransporterNameReasonCode,
                    cb_DestinationBuyerDNDate, cb_OrderNo, cb_OrderDate, cb_TermsOfPayment, cb_TermsOfDelivery,
                    cb_BatchNum, cb_InvoiceNum, cb_InvoiceDate, cb_B2CCustNameUnregisteredDealerDiscount}
                ' The owner is skipped because its pick was never removed from its own list.
                ' Contains compares strings by equality, so a column that is still present in a
                ' box is not added twice. On an unsorted box, Items.Add appends, so a restored
                ' column goes to the end of the list and not back to its old position.
                If box IsNot owner AndAlso Not box.Items.Contains(column.ToString) Then box.Items.Add(column.ToString)
            Next
        End If
        ' The new pick is recorded after the restore and for every kind of pick, placeholder and
        ' Nothing included, so the next change restores this pick and not an older one. If the
        ' loop above throws, this line is not reached and the older entry stays in place.
        PrevColumns(owner) = owner.SelectedItem
    End Sub

    ''' <summary>
    ''' Takes the column picked for GSTIN out of the choices of every other field box, so one
    ''' spreadsheet column cannot be mapped to GSTIN and to a second field as well. This box's own
    ''' list is left as it is, so the picked column stays shown here. When the pick changes, the
    ''' earlier pick is first put back into the lists of the other boxes.
    ''' </summary>
    Private Sub cb_GSTIN_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_GSTIN.SelectedIndexChanged
        ' The empty Catch ends the handler quietly on any exception from RestoreColumn or from the
        ' removals. Removals made before the exception are kept, and the boxes after it still hold
        ' the column.
        Try
            ' This must run before the placeholder check, so the old pick goes back to the other
            ' lists even when the new pick is the placeholder; clearing a field frees its column.
            ' It must also run before the removals. If the event fires with the same column as
            ' before, the restore adds it back and the removals take it out again, so it stays
            ' excluded. In the reverse order it would be left in every list.
            RestoreColumn(cb_GSTIN)
            ' The placeholder is the only pick that skips the removals, so it stays in every list
            ' and each box can return to no mapping. Comparing Object with a String literal
            ' through = is resolved late-bound and compiles only with Option Strict Off.
            If Not cb_GSTIN.SelectedItem = "------Please Select Column------" Then
                ' Items.Remove looks the string up by Equals and drops only the first equal entry,
                ' so a header that appears twice in a list keeps one copy. A box that no longer
                ' holds the column is left unchanged. If SelectedItem is Nothing, this first
                ' ToString throws and the handler ends before any column is removed.
                cb_VchType.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                ' Example: every list holds the placeholder, "Date", "Amount" and "Tax No", and
                ' GSTIN picks "Tax No". Each of the other 50 boxes is left with the placeholder,
                ' "Date" and "Amount". If GSTIN later picks "Date", RestoreColumn appends "Tax No"
                ' to those 50 lists, and these calls then remove "Date" from them.
                cb_LedgerName.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                cb_LedgerItem.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                cb_EnteredBy.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                ' cb_GSTIN is the one box absent from this group; every other tax registration box
                ' is pruned, so GSTIN's column cannot also be picked for GSTRegType, Pan, VatTinNo
                ' or CSTNo.
                cb_GSTRegType.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                cb_Country.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                cb_LRNo.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_GSTIN.SelectedItem.ToString)

                cb_TermsOfPayment.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_GSTIN.SelectedItem.ToString)
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_GSTIN.SelectedItem.ToString)

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works like the GSTIN handler for cb_GSTRegType: it hands back this box's earlier column,
    ''' then removes the new pick from the 50 other boxes, cb_GSTIN included. Because each of the
    ''' two handlers prunes the other's box, the two fields can never share a column, whichever is
    ''' picked first.
    ''' </summary>
    Private Sub cb_GSTRegType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_GSTRegType.SelectedIndexChanged
        Try
            ' This call also stores the new pick for cb_GSTRegType before the check below, so a
            ' later change restores exactly this value.
            RestoreColumn(cb_GSTRegType)
            ' A pick of Nothing still enters this block and stops at the first ToString. By then
            ' RestoreColumn has already recorded Nothing for this box, so the next change restores
            ' nothing.
            If Not cb_GSTRegType.SelectedItem = "------Please Select Column------" Then
                cb_VchType.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_LedgerName.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_LedgerItem.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_EnteredBy.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                ' Here cb_GSTIN takes the place that cb_GSTRegType holds in the GSTIN handler's
                ' list; the owner is the only field box left out.
                cb_GSTIN.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_Country.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_LRNo.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

                cb_TermsOfPayment.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_GSTRegType.SelectedItem.ToString)
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_GSTRegType.SelectedItem.ToString)

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles cb_Pan in the same two steps: it restores the earlier column, then removes the new
    ''' pick from the other 50 boxes. Among those are cb_GSTIN, cb_GSTRegType, cb_VatTinNo and
    ''' cb_CSTNo, and each of their handlers removes its pick from cb_Pan in turn. A PAN column
    ''' therefore stays out of all four lists, and theirs out of this one.
    ''' </summary>
    Private Sub cb_Pan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Pan.SelectedIndexChanged
        Try
            ' Between this call and the removals, the earlier and the new pick both sit in the
            ' other lists for a moment. The handler runs on the UI thread, so no user choice can
            ' fall into that gap.
            RestoreColumn(cb_Pan)
            If Not cb_Pan.SelectedItem = "------Please Select Column------" Then
                cb_VchType.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_LedgerName.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_LedgerItem.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_EnteredBy.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_Pan.SelectedItem.ToString)

                ' This tax registration group omits cb_Pan and lists the other four boxes of the
                ' handled set in the same order as RestoreColumn's array.
                cb_GSTIN.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_Country.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_LRNo.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_Pan.SelectedItem.ToString)

                cb_TermsOfPayment.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_Pan.SelectedItem.ToString)
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_Pan.SelectedItem.ToString)

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles cb_VatTinNo the same way. Switching from column X to column Y returns X to all 50
    ''' other lists, unless a list still holds a copy, and then takes Y out of them. Switching to
    ''' the placeholder returns X and removes nothing.
    ''' </summary>
    Private Sub cb_VatTinNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_VatTinNo.SelectedIndexChanged
        Try
            ' This is the only step that frees the box's earlier column. It runs even when the new
            ' pick is the placeholder, which is how clearing this field offers its column to other
            ' fields again.
            RestoreColumn(cb_VatTinNo)
            If Not cb_VatTinNo.SelectedItem = "------Please Select Column------" Then
                cb_VchType.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_LedgerName.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_LedgerItem.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_EnteredBy.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                ' This is the group where the handlers differ: each one leaves out only its own
                ' box among cb_GSTIN, cb_GSTRegType, cb_Pan, cb_VatTinNo and cb_CSTNo.
                cb_GSTIN.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_CSTNo.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_Country.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_LRNo.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

                cb_TermsOfPayment.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_VatTinNo.SelectedItem.ToString)
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_VatTinNo.SelectedItem.ToString)

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Handles cb_CSTNo with the same restore-then-remove order as the other four handlers. Its
    ''' removal list is RestoreColumn's 51 boxes minus cb_CSTNo.
    ''' </summary>
    Private Sub cb_CSTNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CSTNo.SelectedIndexChanged
        ' As in the other handlers, any exception ends the handler with no message. Removals that
        ' already ran stay in effect, and PrevColumns keeps whatever RestoreColumn recorded.
        Try
            RestoreColumn(cb_CSTNo)
            If Not cb_CSTNo.SelectedItem = "------Please Select Column------" Then
                cb_VchType.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_VchNumber.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_LedgerName.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_Debit.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_Credit.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_UOM.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_Qty.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_Rate.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_LedgerItem.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_Category.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_CostCentre.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_CCCredit.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_CCDebit.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_RefName.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_BWDebit.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_BWCredit.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_CreditPeriod.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_BillDueDate.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_PartyName.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_ValueDate.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_BuyerName.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_EnteredBy.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_RefNo.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_InstNo.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_VoucherNarration.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_LedgerWiseNarration.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                ' The GSTIN, GSTRegType, Pan and VatTinNo boxes are pruned here, so a CST column
                ' cannot also serve as any of the other four registration fields.
                cb_GSTIN.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_GSTRegType.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_Pan.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_VatTinNo.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_Address1.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_Country.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_StateName.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_PlaceOfSupply.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_DelRecNoteNo.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_DelRecDate.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_LRNo.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_TransporterNameReasonCode.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_DestinationBuyerDNDate.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_OrderNo.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_OrderDate.Items.Remove(cb_CSTNo.SelectedItem.ToString)

                cb_TermsOfPayment.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_TermsOfDelivery.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_BatchNum.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_InvoiceNum.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                cb_InvoiceDate.Items.Remove(cb_CSTNo.SelectedItem.ToString)
                ' This is the last of the 50 removals. After it, the CST pick remains only in
                ' cb_CSTNo's own list and in any list that held a second copy of the same header.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_CSTNo.SelectedItem.ToString)

            End If

        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
