' Stops the dispatch and order field boxes of the mapping form from sharing a spreadsheet column
' with any other field box. Each of the five handlers reacts to SelectedIndexChanged on its own
' box. It first calls RestoreColumn with that box. Then, unless the placeholder entry is chosen,
' it removes the chosen header text from the Items of the 50 other field boxes. These handlers and
' the date and narration handlers all change the same Items collections. So which columns a box
' can still offer depends on the order in which earlier choices were made across the whole form.
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Data.OleDb
Imports WINCER_GRD
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports Mixpanel
Partial Public Class Frm_MappingUserSheet
    Inherits Form

    ''' <summary>
    ''' Runs when the user picks a column in cb_DelRecDate and takes that column off the lists of
    ''' the 50 other boxes below, so it cannot be mapped twice. When the choice changes, the column
    ''' chosen before is first put back in those boxes.
    ''' </summary>
    Private Sub cb_DelRecDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_DelRecDate.SelectedIndexChanged
        ' Any exception ends the removals and is discarded by the empty Catch. Boxes earlier in
        ' the sequence have already lost the column, later ones keep it.
        Try
            ' RestoreColumn runs before the placeholder test and before any removal, so it runs on
            ' every index change, including a switch back to the placeholder. Whatever it adds to
            ' other lists is followed by the removals below, so the newly chosen text still ends
            ' up removed. An exception inside it lands in the same empty Catch and skips every
            ' removal.
            RestoreColumn(cb_DelRecDate)
            ' The placeholder text must match the entry loaded into the lists exactly, or choosing
            ' the placeholder would strip it from every other box. SelectedItem is an Object, so
            ' this "=" is a late-bound comparison and needs Option Strict Off. When SelectedItem
            ' is Nothing the test is not equal, so the block runs and ToString throws; the Catch
            ' then leaves every list unchanged.
            If Not (cb_DelRecDate.SelectedItem = "------Please Select Column------") Then
                ' Items.Remove matches with Equals, so the string from ToString finds an entry
                ' only if the items are strings with the same text. A column already missing from
                ' a list is skipped without an exception. Only the first matching entry goes, so a
                ' column name that appears twice in one list leaves one copy behind.
                cb_VchType.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                ' Each line calls SelectedItem.ToString() again rather than keeping it in a local.
                ' All 50 calls give the same text only while this box's selection stays unchanged
                ' during the run.
                cb_VchNumber.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                ' String equality is ordinal and case sensitive. For example, picking "Qty"
                ' removes an entry "Qty" but leaves "QTY" or "Qty " in place, so headers that
                ' differ only in case or trailing spaces can still be mapped to two fields.
                cb_ItemName.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                ' SelectedIndexChanged is raised for any change of SelectedIndex, not only a user
                ' click. Code that sets this box's SelectedIndex therefore also runs all of these
                ' removals.
                cb_CCCredit.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                ' Lists are also trimmed by the handlers of the other boxes. For example, once
                ' "Date" is chosen in cb_ValueDate, that handler has already taken "Date" out of
                ' cb_DelRecDate's list, so this box cannot offer it. The rule is kept by what each
                ' list contains, not by any check of another box's current selection.
                cb_BillDueDate.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_ValueDate.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                ' Both narration boxes are targets, so a column chosen here is unavailable to
                ' either narration field.
                cb_VoucherNarration.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_LedgerWiseNarration.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                ' The GSTIN through B2C group comes after the narration boxes in every handler
                ' here. Keeping the same order in each handler makes a missing box easy to spot
                ' when the handlers are compared.
                cb_GSTIN.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                ' The cb_LRNo handler below removes from cb_DelRecDate in turn. Whichever of the
                ' two boxes picks a column first takes it away from the other.
                cb_LRNo.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_TransporterNameReasonCode.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_DestinationBuyerDNDate.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_OrderNo.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_OrderDate.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
                ' Example, starting from full lists with nothing mapped and headers "A", "B", "C"
                ' and "D": choosing "B" here leaves "A", "C", "D" and the placeholder in
                ' cb_BatchNum and in every other target. That is four entries where there were
                ' five, while cb_DelRecDate still holds all five.
                cb_BatchNum.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
            ' The sequence names every box in this group except cb_DelRecDate itself, so the
            ' chosen column stays in the box that chose it. A new field box needs a line in each
            ' of these handlers and a handler of its own.
            cb_InvoiceNum.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
            ' These three lines sit at a shallower indent but are still inside the If block,
            ' because End If follows them. They run only when a real column is chosen.
            cb_InvoiceDate.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_DelRecDate.SelectedItem.ToString())
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rule for cb_LRNo: the chosen column leaves all other boxes and stays in cb_LRNo. The
    ''' placeholder, null and exception cases behave as in the cb_DelRecDate handler.
    ''' </summary>
    Private Sub cb_LRNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LRNo.SelectedIndexChanged
        ' The Try is laid out as in the cb_DelRecDate handler. A failure in RestoreColumn, in the
        ' placeholder comparison or in any Remove ends the handler with no message, and lists
        ' already changed stay changed.
        Try
            RestoreColumn(cb_LRNo)
            ' Choosing the placeholder here skips all 50 removals, so this box then takes no
            ' column away from the others.
            If Not (cb_LRNo.SelectedItem = "------Please Select Column------") Then
                cb_VchType.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_BillDueDate.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_ValueDate.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_LRNo.SelectedItem.ToString())
                ' Both narration boxes are targets here. The date and narration handlers also list
                ' cb_DelRecDate, cb_LRNo, cb_TransporterNameReasonCode, cb_DestinationBuyerDNDate
                ' and cb_OrderNo as targets, so the exclusion works in both directions between the
                ' two groups.
                cb_VoucherNarration.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_LedgerWiseNarration.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_GSTIN.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_LRNo.SelectedItem.ToString())
                ' Here cb_DelRecDate is included and cb_LRNo is left out. Each handler skips only
                ' its own box.
                cb_DelRecDate.Items.Remove(cb_LRNo.SelectedItem.ToString())
                ' The cb_TransporterNameReasonCode handler below removes from cb_LRNo as well, so
                ' each of the pair excludes the other.
                cb_TransporterNameReasonCode.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_DestinationBuyerDNDate.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_OrderNo.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_OrderDate.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_LRNo.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_LRNo.SelectedItem.ToString())
            ' As in the handler above, the three less indented lines still belong to the If block.
            cb_InvoiceNum.Items.Remove(cb_LRNo.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_LRNo.SelectedItem.ToString())
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_LRNo.SelectedItem.ToString())
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same rule for cb_TransporterNameReasonCode. If the user switches from column "A" to column
    ''' "B" here, "A" is put back into the other lists and "B" is taken out.
    ''' </summary>
    Private Sub cb_TransporterNameReasonCode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_TransporterNameReasonCode.SelectedIndexChanged
        Try
            ' The sender parameter is never read. The box is named directly in every line, so even
            ' if this method were wired to another box's event, it would still restore and remove
            ' for cb_TransporterNameReasonCode.
            RestoreColumn(cb_TransporterNameReasonCode)
            ' The test compares the whole item text, so only the exact placeholder string skips
            ' the removals. For example, with headers "Truck" and "Reason", picking "Reason" here
            ' sends 50 Remove calls for "Reason".
            If Not (cb_TransporterNameReasonCode.SelectedItem = "------Please Select Column------") Then
                cb_VchType.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_BillDueDate.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_ValueDate.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_VoucherNarration.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_LedgerWiseNarration.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_GSTIN.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                ' cb_DelRecDate and cb_LRNo are both targets, so the dispatch boxes handled in
                ' this class all exclude one another, whichever is chosen first.
                cb_DelRecDate.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                ' cb_LRNo is in this list, so a column chosen here also drops out of cb_LRNo even
                ' if it is listed there.
                cb_LRNo.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_DestinationBuyerDNDate.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_OrderNo.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                ' cb_OrderDate and cb_OrderNo are separate targets, so a column picked here is
                ' taken from both.
                cb_OrderDate.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_TransporterNameReasonCode.SelectedItem.ToString())
        End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rule for cb_DestinationBuyerDNDate, with the same 50 target boxes minus itself.
    ''' </summary>
    Private Sub cb_DestinationBuyerDNDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_DestinationBuyerDNDate.SelectedIndexChanged
        Try
            RestoreColumn(cb_DestinationBuyerDNDate)
            ' The test is on the item text. A sheet header that reads exactly like the placeholder
            ' would also be treated as unmapped and never removed from the other lists.
            If Not (cb_DestinationBuyerDNDate.SelectedItem = "------Please Select Column------") Then
                cb_VchType.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_BillDueDate.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_ValueDate.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_VoucherNarration.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_LedgerWiseNarration.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_GSTIN.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                ' The source of each removal is this box's own selection, not the event arguments.
                ' The removal reaches cb_DelRecNoteNo even if that box already shows the same text
                ' as its choice.
                cb_DelRecNoteNo.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_DelRecDate.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_LRNo.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                ' Removing the entry from cb_TransporterNameReasonCode acts on its Items, whether
                ' or not that box currently shows that column.
                cb_TransporterNameReasonCode.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                ' This Remove and the matching one in the cb_OrderNo handler below keep the two
                ' boxes from sharing a column.
                cb_OrderNo.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_OrderDate.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
            cb_InvoiceNum.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
            cb_InvoiceDate.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
            ' As before, the three less indented lines are still inside the If.
            cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_DestinationBuyerDNDate.SelectedItem.ToString())
        End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rule for cb_OrderNo. Example: with sheet columns "Date", "Order Ref" and "Qty",
    ''' choosing "Order Ref" here leaves 2 columns plus the placeholder in each of the 50 other
    ''' boxes, while cb_OrderNo still lists all 3. Picking "Order Ref" again later finds nothing
    ''' left to remove elsewhere.
    ''' </summary>
    Private Sub cb_OrderNo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_OrderNo.SelectedIndexChanged
        Try
            ' As in the other handlers, sender is unused and cb_OrderNo is named in every line, so
            ' this body serves only that box.
            RestoreColumn(cb_OrderNo)
            If Not (cb_OrderNo.SelectedItem = "------Please Select Column------") Then
                cb_VchType.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_VchNumber.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_LedgerName.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_Debit.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_Credit.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_ItemName.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_UOM.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_Qty.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_Rate.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_LedgerItem.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_Category.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_CostCentre.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_CCCredit.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_CCDebit.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_BillType.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_RefName.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_BWDebit.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_BWCredit.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_CreditPeriod.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_TransType.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_BillDueDate.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_PartyName.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                ' cb_PartyName and cb_BuyerName are separate targets, so a column chosen here is
                ' removed from both party fields.
                cb_ValueDate.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_BuyerName.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_EnteredBy.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_RefNo.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_InstNo.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_VoucherNarration.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_LedgerWiseNarration.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_GSTIN.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_GSTRegType.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_Pan.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_VatTinNo.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_CSTNo.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_Address1.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_Country.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_StateName.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_PlaceOfSupply.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_DelRecNoteNo.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_DelRecDate.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_LRNo.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_TransporterNameReasonCode.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                ' Each Remove scans its list from the top until it finds a match. With 30 sheet
                ' columns plus the placeholder in every list, one selection costs at most 50 × 31
                ' = 1,550 string comparisons.
                cb_DestinationBuyerDNDate.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                ' The order of the Removes does not affect the result unless one throws. In that
                ' case only the boxes before the failing line lose the column.
                cb_OrderDate.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_TermsOfPayment.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_TermsOfDelivery.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_BatchNum.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_InvoiceNum.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                cb_InvoiceDate.Items.Remove(cb_OrderNo.SelectedItem.ToString())
                ' After this line the handler ends. Nothing in it records the mapping anywhere
                ' else, so the result is held only in the boxes' Items and selections.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_OrderNo.SelectedItem.ToString())
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
