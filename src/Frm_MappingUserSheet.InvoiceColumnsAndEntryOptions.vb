' Lets the user map worksheet column headings onto voucher fields, and choose which optional
' sections and amount layouts the mapping uses. When a heading is chosen in one of the two handled
' field combos, RestoreColumn is called first with that combo. The heading is then removed from
' the other combos' lists, so it is no longer offered for another field. Three check boxes share
' one extra tab page: it is inserted when the first of them is ticked and removed when the last is
' cleared. Radio buttons switch the amount and ledger layouts and try to preselect matching
' headings by their text. The close button sets screen updating and alerts on the host Office
' application back to True before closing.
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picking a heading for the invoice date takes it out of each of the other combos listed
    ''' below, so that worksheet column is no longer offered for those fields.
    ''' </summary>
    Private Sub cb_InvoiceDate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_InvoiceDate.SelectedIndexChanged
        Try
            ' RestoreColumn runs before any removal and inside the Try, so if it throws, the empty
            ' Catch skips all the removals as well.
            RestoreColumn(cb_InvoiceDate)
            ' A cleared selection makes SelectedItem Nothing, so the first ToString call throws;
            ' the empty Catch then ends the handler with nothing removed. The placeholder entry
            ' itself is never removed, so every list keeps it.
            If Not cb_InvoiceDate.SelectedItem = "------Please Select Column------" Then

                ' Items.Remove takes out only the first item equal to the given string. A heading
                ' missing from a list, for instance one removed by an earlier choice, leaves that
                ' list unchanged without raising an error. Example: selecting "Bill Date" here
                ' removes "Bill Date" from cb_VchType if it is still listed there.
                cb_VchType.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_VchNumber.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_LedgerName.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_Debit.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_Credit.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_UOM.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_Qty.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_Rate.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_LedgerItem.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_Category.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_CostCentre.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_CCCredit.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_CCDebit.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_RefName.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_BWDebit.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_BWCredit.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_CreditPeriod.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_BillDueDate.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_PartyName.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_ValueDate.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_BuyerName.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_EnteredBy.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_RefNo.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_InstNo.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_VoucherNarration.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_LedgerWiseNarration.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_GSTIN.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_GSTRegType.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_Pan.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_VatTinNo.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_CSTNo.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_Address1.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_Country.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_StateName.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_PlaceOfSupply.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_DelRecNoteNo.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_DelRecDate.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_LRNo.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_TransporterNameReasonCode.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_DestinationBuyerDNDate.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_OrderNo.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_OrderDate.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_TermsOfPayment.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_TermsOfDelivery.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_BatchNum.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                cb_InvoiceNum.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)

                ' The last removal also covers the B2C combo, whose own handler below removes its
                ' heading from cb_InvoiceDate, so a choice in either one is dropped from the
                ' other's list.
                cb_B2CCustNameUnregisteredDealerDiscount.Items.Remove(cb_InvoiceDate.SelectedItem.ToString)


            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the invoice-date handler for the B2C customer/discount combo. The chosen heading
    ''' goes through RestoreColumn and is then removed from the same set of combos, with
    ''' cb_InvoiceDate taking this combo's place in the list.
    ''' </summary>
    Private Sub cb_B2CCustNameUnregisteredDealerDiscount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_B2CCustNameUnregisteredDealerDiscount.SelectedIndexChanged
        Try
            RestoreColumn(cb_B2CCustNameUnregisteredDealerDiscount)
            ' A cleared selection or a RestoreColumn failure is swallowed by the empty Catch here
            ' too, and any removals already made before the failure stay in effect.
            If Not cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem = "------Please Select Column------" Then

                cb_VchType.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_VchNumber.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_LedgerName.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_Debit.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_Credit.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_ItemName.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_UOM.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_Qty.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_Rate.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_LedgerItem.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_Category.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_CostCentre.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_CCCredit.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_CCDebit.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_BillType.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_RefName.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_BWDebit.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_BWCredit.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_CreditPeriod.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_TransType.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_BillDueDate.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_PartyName.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_ValueDate.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_BuyerName.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_EnteredBy.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_RefNo.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_InstNo.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_VoucherNarration.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_LedgerWiseNarration.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_GSTIN.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_GSTRegType.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_Pan.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_VatTinNo.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_CSTNo.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_Address1.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_Country.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_StateName.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_PlaceOfSupply.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_DelRecNoteNo.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_DelRecDate.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_LRNo.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_TransporterNameReasonCode.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_DestinationBuyerDNDate.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_OrderNo.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_OrderDate.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_TermsOfPayment.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_TermsOfDelivery.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_BatchNum.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_InvoiceNum.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)

                cb_InvoiceDate.Items.Remove(cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ScreenUpdating and DisplayAlerts belong to the whole host application, so they are set back
    ''' to True before the form closes rather than left in whatever state they were. Only this
    ''' button runs these two lines; closing the form by another route does not pass through here.
    ''' </summary>
    Private Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' TabPage3 is shared by the inventory, cost-centre and bill-wise options. Each handler inserts
    ''' it only when its own box becomes ticked while the other two are clear, and removes it only
    ''' when its box is cleared while the other two are clear. Example: tick Cost Centre (page
    ''' inserted), tick Inventory (no change), clear Cost Centre (page kept), clear Inventory (page
    ''' removed). The three handlers must keep this same rule for the page to be present exactly
    ''' while at least one box is ticked.
    ''' </summary>
    Private Sub chk_Inventory_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Inventory.CheckedChanged
        If chk_Inventory.Checked = True Then
            If chk_CostCentre.Checked = False And chk_BillWise.Checked = False Then
                ' Index 1 places the shared page directly after the first tab, whichever of the
                ' three options adds it.
                TabControl1.TabPages.Insert(1, TabPage3)
            End If

            Grp_Inventory.Visible = True
            ' Inventory also has a tab of its own, which Add appends after all current pages.
            ' Because CheckedChanged fires only on a real change, this Add and the Remove below
            ' alternate.
            TabControl1.TabPages.Add(TabPage1)

        Else
            If chk_CostCentre.Checked = False And chk_BillWise.Checked = False Then
                TabControl1.TabPages.Remove(TabPage3)
            End If

            Grp_Inventory.Visible = False
            TabControl1.TabPages.Remove(TabPage1)
        End If
    End Sub

    ''' <summary>
    ''' Same shared-page rule as the inventory handler, but cost centres add no tab of their own and
    ''' only toggle Grp_CostCentres.
    ''' </summary>
    Private Sub chk_CostCentre_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CostCentre.CheckedChanged
        If chk_CostCentre.Checked = True Then
            If chk_Inventory.Checked = False And chk_BillWise.Checked = False Then
                TabControl1.TabPages.Insert(1, TabPage3)
            End If

            Grp_CostCentres.Visible = True

        Else
            If chk_Inventory.Checked = False And chk_BillWise.Checked = False Then
                TabControl1.TabPages.Remove(TabPage3)
            End If
            Grp_CostCentres.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Same shared-page rule. The bill-wise option also shows or hides the bill due date combo and
    ''' its label together with Grp_BillWise, so that mapping is visible only while bill-wise is
    ''' ticked.
    ''' </summary>
    Private Sub chk_BillWise_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BillWise.CheckedChanged
        If chk_BillWise.Checked = True Then
            If chk_Inventory.Checked = False And chk_CostCentre.Checked = False Then
                TabControl1.TabPages.Insert(1, TabPage3)
            End If

            Grp_BillWise.Visible = True
            cb_BillDueDate.Visible = True
            lbl_BillDueDate.Visible = True

        Else
            If chk_Inventory.Checked = False And chk_CostCentre.Checked = False Then
                TabControl1.TabPages.Remove(TabPage3)
            End If

            Grp_BillWise.Visible = False
            cb_BillDueDate.Visible = False
            lbl_BillDueDate.Visible = False
        End If
    End Sub

    Private Sub rb_TwoColDrCr_CheckedChanged(sender As Object, e As EventArgs) Handles rb_TwoColDrCr.CheckedChanged
        If rb_TwoColDrCr.Checked = True Then
            PAnel_SPlitBY.Visible = False
            ' The two-column layout relabels the amount combos and re-enables both sides.
            lbl_depAmt.Text = "Debit Amt :"
            lbl_withdrAmt.Text = "Credit Amt :"
            ' Enabling both sides here undoes rb_NegativeSign, which disables the credit side.
            lbl_depAmt.Enabled = True
            cb_Debit.Enabled = True
            lbl_withdrAmt.Enabled = True
            cb_Credit.Enabled = True

            Dim st As String = ""
            Try
                ' Finds the first heading in list order whose lower-cased text contains "debit" or
                ' "withdraw" and selects it. Example: with items "Date", "Withdrawal Amt",
                ' "Deposit Amt", index 0 misses and sets SelectedIndex to -1, then index 1
                ' contains "withdraw", is selected, and the loop stops.
                For i As Integer = 0 To cb_Debit.Items.Count - 1 Step 1
                    st = ""
                    st = LCase(cb_Debit.Items(i).ToString)
                    If st.Contains(LCase("Debit")) = True Or st.Contains(LCase("Withdraw")) = True Then
                        cb_Debit.SelectedIndex = i
                        Exit For
                    Else
                        ' Every miss clears the selection, so when no heading matches, the combo
                        ' ends with nothing selected and any column the user had picked is
                        ' dropped.
                        cb_Debit.SelectedIndex = -1
                    End If
                Next i
            Catch ex As Exception

            End Try

            Dim st1 As String = ""
            Try

                ' The credit side works the same way with "credit" or "deposit". If cb_Credit held
                ' the same items as the example above, "Deposit Amt" at index 2 would be picked.
                For i As Integer = 0 To cb_Credit.Items.Count - 1 Step 1
                    st1 = ""
                    st1 = LCase(cb_Credit.Items(i).ToString)
                    If st1.Contains(LCase("Credit")) = True Or st1.Contains(LCase("Deposit")) = True Then
                        cb_Credit.SelectedIndex = i
                        Exit For
                    Else
                        cb_Credit.SelectedIndex = -1
                    End If
                Next i
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' The one-column layout uses cb_Debit for the amount column and cb_Credit for the column that
    ''' marks each amount as debit or credit. The labels change here, but enabling the credit side
    ''' is left to rb_DRCR and rb_NegativeSign.
    ''' </summary>
    Private Sub rb_OneColDrCr_CheckedChanged(sender As Object, e As EventArgs) Handles rb_OneColDrCr.CheckedChanged
        If rb_OneColDrCr.Checked = True Then
            PAnel_SPlitBY.Visible = True
            lbl_depAmt.Text = "Amt :"
            lbl_withdrAmt.Text = "Select DR/Cr :"

            Dim st As String = ""
            Try
                For i As Integer = 0 To cb_Credit.Items.Count - 1 Step 1
                    st = ""
                    st = LCase(cb_Credit.Items(i).ToString)
                    ' Eight spellings are accepted: Dr and Cr in either order, joined by "/" or
                    ' "|", with or without one space on each side. Example: "DR/CR Flag"
                    ' lower-cases to "dr/cr flag" and matches, while "Dr - Cr" matches none and
                    ' leaves cb_Credit with no selection.
                    If st.Contains(LCase("Dr/Cr")) = True Or st.Contains(LCase("Dr / Cr")) = True Or st.Contains(LCase("Cr/Dr")) = True Or st.Contains(LCase("Cr / Dr")) = True _
                Or st.Contains(LCase("Cr|Dr")) = True Or st.Contains(LCase("Dr|Cr")) = True Or st.Contains(LCase("Cr | Dr")) = True Or st.Contains(LCase("Dr | Cr")) = True Then
                        cb_Credit.SelectedIndex = i
                        Exit For
                    Else
                        cb_Credit.SelectedIndex = -1
                    End If
                Next i
            Catch ex As Exception

            End Try

            Dim st1 As String = ""
            Try

                For i As Integer = 0 To cb_Debit.Items.Count - 1 Step 1
                    st1 = ""
                    st1 = LCase(cb_Debit.Items(i).ToString)
                    ' Any heading containing "amount" already passes the first test, so the first
                    ' such heading in list order is chosen. For example, "Withdrawal Amount" would
                    ' be chosen if it comes before a plain "Amount" column.
                    If st1.Contains(LCase("Amount")) = True Or st1.Contains(LCase("Transaction Amount")) = True Then
                        cb_Debit.SelectedIndex = i
                        Exit For
                    Else
                        cb_Debit.SelectedIndex = -1
                    End If
                Next i
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Re-enables the second column choice that rb_NegativeSign turns off, so switching back makes
    ''' the Dr/Cr indicator combo usable again.
    ''' </summary>
    Private Sub rb_DRCR_CheckedChanged(sender As Object, e As EventArgs) Handles rb_DRCR.CheckedChanged
        If rb_DRCR.Checked = True Then
            lbl_withdrAmt.Enabled = True
            cb_Credit.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' With the negative-sign option, the Dr/Cr column combo and its label are disabled, leaving
    ''' only the amount column in use; nothing here clears the combo's current selection.
    ''' </summary>
    Private Sub rb_NegativeSign_CheckedChanged(sender As Object, e As EventArgs) Handles rb_NegativeSign.CheckedChanged
        If rb_NegativeSign.Checked = True Then
            lbl_withdrAmt.Enabled = False
            cb_Credit.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Each ledger mode shows its own panel and hides the others. The single and Dr/Cr ledger modes
    ''' re-enable rb_NegativeSign, which the multiple-ledger mode disables.
    ''' </summary>
    Private Sub rb_SingleLedger_CheckedChanged(sender As Object, e As EventArgs) Handles rb_SingleLedger.CheckedChanged
        If rb_SingleLedger.Checked = True Then
            rb_NegativeSign.Enabled = True
            Panel_SingleLedger.Visible = True
            Panel_DRCRLedger.Visible = False
            Grp_DRCRColumns.Visible = True
            Grp_DRCRLEdgerAmount.Visible = False
            Panel_MultipleLedgers.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Compared with the single-ledger mode, the Dr/Cr column group is swapped for the Dr/Cr ledger
    ''' amount group.
    ''' </summary>
    Private Sub rb_DRCRLedger_CheckedChanged(sender As Object, e As EventArgs) Handles rb_DRCRLedger.CheckedChanged
        If rb_DRCRLedger.Checked = True Then
            rb_NegativeSign.Enabled = True
            Panel_SingleLedger.Visible = False
            Panel_DRCRLedger.Visible = True
            Grp_DRCRColumns.Visible = False
            Grp_DRCRLEdgerAmount.Visible = True
            Panel_MultipleLedgers.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Multiple ledgers force the one-column layout with a Dr/Cr split. Setting these Checked
    ''' values runs rb_OneColDrCr_CheckedChanged and rb_DRCR_CheckedChanged when they were not
    ''' already checked, which relabels the combos, reruns the column guesses and re-enables
    ''' cb_Credit. rb_NegativeSign is disabled last, so the sign-based option cannot be picked while
    ''' this mode is active.
    ''' </summary>
    Private Sub rb_Multiple_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Multiple.CheckedChanged
        If rb_Multiple.Checked = True Then
            Panel_SingleLedger.Visible = False
            Panel_DRCRLedger.Visible = False
            Grp_DRCRColumns.Visible = True
            rb_OneColDrCr.Checked = True
            rb_DRCR.Checked = True
            Grp_DRCRLEdgerAmount.Visible = False
            Panel_MultipleLedgers.Visible = True
            rb_NegativeSign.Enabled = False
        End If
    End Sub

End Class
