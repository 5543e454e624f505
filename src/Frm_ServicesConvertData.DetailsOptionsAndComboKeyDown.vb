' Drives the detail-options part of a form that maps worksheet columns to voucher fields inside an
' Excel add-in. Radio buttons switch the debit and credit sides between a single party combo and a
' multi-select checked list. Option checkboxes show a group and pre-select column combos by
' case-insensitive substring matches against fixed keywords. Load_Inventory_Columns turns the
' current party choices into the ledger list, so it must run after those choices are made; both
' Button1 and the inventory checkbox call it. Cancel deletes the sheet named by copySheetName and
' restores Excel's alert and screen-update flags, while the KeyDown handlers keep combo dropdowns
' closed while typing.
Imports Microsoft.Office.Tools.Excel

Partial Public Class Frm_ServicesConvertData
    Inherits Form

    ''' <summary>
    ''' Copies the chosen company into the text box; when nothing is selected (index -1)
    ''' SelectedItem is Nothing, the ToString call throws, and the catch leaves the text box
    ''' unchanged.
    ''' </summary>
    Private Sub cb_CompanyName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CompanyName.SelectedIndexChanged
        Try

            txt_CompanyName.Text = cb_CompanyName.SelectedItem.ToString

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Although named for a debit type, this is wired to rb_SingleDebit and acts only when it
    ''' becomes checked; nothing is undone when it becomes unchecked. Single mode hides the
    ''' multi-select group and reads the party from cb_DrPartyName.
    ''' </summary>
    Private Sub rb_DebitType_CheckedChanged(sender As Object, e As EventArgs) Handles rb_SingleDebit.CheckedChanged
        If rb_SingleDebit.Checked = True Then
            grp_SelectMultipleDrDetails.Visible = False
            cb_DrPartyName.Enabled = True
            cb_DrAmt.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Wired to rb_MultipleDebit. Clearing both debit combos to -1 drops any single-party pick, so
    ''' Load_Inventory_Columns reads the checked list instead. Chk_AdditionalLedgers_Dr is enabled
    ''' here and is not disabled again by the single-debit handler.
    ''' </summary>
    Private Sub rb_CreditType_CheckedChanged(sender As Object, e As EventArgs) Handles rb_MultipleDebit.CheckedChanged
        If rb_MultipleDebit.Checked = True Then
            Chk_AdditionalLedgers_Dr.Enabled = True
            grp_SelectMultipleDrDetails.Visible = True
            cb_DrPartyName.Enabled = True
            cb_DrAmt.Enabled = True
            cb_DrPartyName.SelectedIndex = -1
            cb_DrAmt.SelectedIndex = -1
        End If
    End Sub

    Private Sub cb_worksheets_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_worksheets.SelectedIndexChanged
        Try
            ' Activate the chosen sheet before the conversion and column load, because both run
            ' against the active sheet. Screen updating is off for the conversion, which turns it
            ' back on at its end. Any failure is swallowed and leaves the column lists as they were.
            Globals.ThisAddIn.Application.Worksheets(cb_worksheets.SelectedItem.ToString).Activate()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ConvertTextFieldToNumeric()
            loadcolumndetails()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each cleanup step has its own Try, so a failed sheet delete (for example, no sheet by that
    ''' name) still lets the original sheet be reselected and the flags restored. The outer catch
    ''' makes sure the form closes even if setting an Application property throws.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Try
            Try
                ' Removes the working copy sheet by name; the lookup throws if the sheet is
                ' already gone, and that error is ignored.
                Globals.ThisAddIn.Application.Worksheets(copySheetName).Delete
            Catch ex As Exception

            End Try

            Try
                ' Returns the user to the sheet recorded in ActivesheetSheetName, if it still
                ' exists.
                Globals.ThisAddIn.Application.Worksheets(ActivesheetSheetName).Select()
            Catch ex As Exception

            End Try
            ' Both flags are set to True whatever they were when the form opened.
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
        Catch ex As Exception
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Credit-side mirror of the single-debit handler: it hides the credit multi-select group and
    ''' uses cb_CrPartyName.
    ''' </summary>
    Private Sub rb_SingleCredit_CheckedChanged(sender As Object, e As EventArgs) Handles rb_SingleCredit.CheckedChanged
        If rb_SingleCredit.Checked = True Then
            grp_SelectMultipleCrDetails.Visible = False
            cb_CrPartyName.Enabled = True
            cb_CrAmt.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Credit-side mirror of the multiple-debit handler: it resets the credit combos to -1 and
    ''' enables Chk_AdditionalLedgers_Cr.
    ''' </summary>
    Private Sub rb_MultipleCredit_CheckedChanged(sender As Object, e As EventArgs) Handles rb_MultipleCredit.CheckedChanged
        If rb_MultipleCredit.Checked = True Then
            grp_SelectMultipleCrDetails.Visible = True
            cb_CrPartyName.Enabled = True
            cb_CrAmt.Enabled = True
            cb_CrPartyName.SelectedIndex = -1
            cb_CrAmt.SelectedIndex = -1
            Chk_AdditionalLedgers_Cr.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the chosen voucher type into Cbo_Conect2TallyVchType; with no selection the guard
    ''' skips the copy, and any other error is ignored.
    ''' </summary>
    Private Sub cb_vchType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_vchType.SelectedIndexChanged
        Try
            If cb_vchType.SelectedItem <> Nothing Then
                Cbo_Conect2TallyVchType.Text = cb_vchType.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Opens the topic page inside the help file whose path is held in
    ''' GlobalVariable1.TCAAT_gReHelpFile; any exception is swallowed, so a failure shows nothing.
    ''' </summary>
    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "ServicesOrJournals.html")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ties the debit select-all box to chkl_AdditionalDetails, the list Load_Inventory_Columns
    ''' reads when single debit is off.
    ''' </summary>
    Private Sub chk_selectAllDr_CheckedChanged(sender As Object, e As EventArgs) Handles chk_selectAllDr.CheckedChanged
        If chk_selectAllDr.Checked = True Then
            GlobalVariable1.SelectAll(chkl_AdditionalDetails)
        Else
            GlobalVariable1.UnSelectAll(chkl_AdditionalDetails)
        End If
    End Sub

    ''' <summary>
    ''' Ties the credit select-all box to chkl_DrOrCr, the list Load_Inventory_Columns reads when
    ''' single credit is off.
    ''' </summary>
    Private Sub chk_SelectallMultipleCr_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SelectallMultipleCr.CheckedChanged
        If chk_SelectallMultipleCr.Checked = True Then
            GlobalVariable1.SelectAll(chkl_DrOrCr)
        Else
            GlobalVariable1.UnSelectAll(chkl_DrOrCr)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the ledger list before showing TabPage1, so the page opens with current party
    ''' choices. Hiding the button keeps this path from adding the same page again; if anything
    ''' throws first, the button stays visible.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Load_Inventory_Columns()
            TabControl1.TabPages.Add(TabPage1)
            TabControl1.SelectedTab = TabPage1
            Button1.Visible = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds cb_LedgerItem from the party choices. Debit entries come first, then credit, and
    ''' duplicates are kept. Example: single debit "Cash" with credits "Rent" and "Power" checked
    ''' gives Cash, Rent, Power in the general case. A debit note uses only cb_CrPartyName, which
    ''' multiple-credit mode has set to -1; that throws, and the combo ends up empty.
    ''' </summary>
    Private Sub Load_Inventory_Columns()
        Dim crlist As New List(Of String)

        ' Single mode adds the selected debit column, or nothing if none is chosen; otherwise
        ' every checked debit item is added in list order.
        If rb_SingleDebit.Checked = True Then
            'Debit Sld
            If cb_DrPartyName.SelectedItem = Nothing Then
            Else
                crlist.Add(cb_DrPartyName.SelectedItem.ToString)
            End If
        Else
            'Multiple
            If chkl_AdditionalDetails.CheckedItems.Count = 0 Then
            Else
                For i As Integer = 0 To chkl_AdditionalDetails.CheckedItems.Count - 1
                    crlist.Add(chkl_AdditionalDetails.CheckedItems.Item(i).ToString)
                Next
            End If
        End If

        ' Same rule for the credit side, appended after the debit entries.
        If rb_SingleCredit.Checked = True Then
            If cb_CrPartyName.SelectedItem = Nothing Then
            Else
                crlist.Add(cb_CrPartyName.SelectedItem.ToString)
            End If
        Else
            'Multiple
            If chkl_DrOrCr.CheckedItems.Count = 0 Then
            Else
                For i As Integer = 0 To chkl_DrOrCr.CheckedItems.Count - 1
                    crlist.Add(chkl_DrOrCr.CheckedItems.Item(i).ToString)
                Next
            End If
        End If

        ' Cleared on every call so repeated calls do not pile up entries.
        cb_LedgerItem.Items.Clear()
        ' A debit note offers only the credit party and a credit note only the debit party; a
        ' missing selection throws, is ignored, and leaves the combo empty.
        If Rb_DebitNote.Checked = True Then
            'Debit Note Case
            Try
                cb_LedgerItem.Items.Add(cb_CrPartyName.SelectedItem.ToString)
            Catch ex As Exception
            End Try
        ElseIf Rb_CreditNote.Checked = True Then
            'Credit Note Case
            Try
                cb_LedgerItem.Items.Add(cb_DrPartyName.SelectedItem.ToString)
            Catch ex As Exception
            End Try
        Else
            'Others
            Try
                ' In every other case, all gathered names are added in order.
                For k As Integer = 0 To crlist.Count - 1
                    cb_LedgerItem.Items.Add(crlist(k))
                Next
            Catch ex As Exception
            End Try
        End If
    End Sub

    'Select Cost Centers
    Private Sub chk_SelectCostCentres_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SelectCostCentres.CheckedChanged
        ' For each of the four combos, the first item whose lowercased text contains the
        ' lowercased keyword is selected; if nothing matches, the existing selection stays. Each
        ' search has its own Try, so a failure in one does not stop the rest. Example: items
        ' "Date", "Cost Category", "Cost Centre" give Category index 1 and CostCentre index 2.
        If chk_SelectCostCentres.Checked = True Then
            Grp_CostCentres.Visible = True
            Dim Category As String = ""
            'Select Category
            Try
                For i As Integer = 0 To cb_Category.Items.Count - 1
                    Category = ""
                    Category = LCase(cb_Category.Items(i).ToString)
                    ' The match is case-insensitive only because both sides are lowercased before
                    ' Contains.
                    If Category.Contains(LCase("Category")) Then
                        cb_Category.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            'Select CostCentre
            Dim CostCentre As String = ""
            Try
                For i As Integer = 0 To cb_CostCentre.Items.Count - 1
                    CostCentre = ""
                    CostCentre = LCase(cb_CostCentre.Items(i).ToString)
                    If CostCentre.Contains(LCase("Centre")) Then
                        cb_CostCentre.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            'CC DEBIT
            Dim CCDebit As String = ""
            Try
                ' Both spellings are tested on each item before moving on, so the earliest item
                ' matching either "ccdebit" or "cc debit" wins.
                For i As Integer = 0 To cb_CCDebit.Items.Count - 1
                    CCDebit = ""
                    CCDebit = LCase(cb_CCDebit.Items(i).ToString)
                    If CCDebit.Contains(LCase("CCDebit")) Then
                        cb_CCDebit.SelectedIndex = i
                        Exit For
                    ElseIf CCDebit.Contains(LCase("CC Debit")) Then
                        cb_CCDebit.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            'CC Credit
            Dim CCCredit As String = ""
            Try
                ' Same two-spelling search as the debit combo, using "cccredit" and "cc credit".
                For i As Integer = 0 To cb_CCCredit.Items.Count - 1
                    CCCredit = ""
                    CCCredit = LCase(cb_CCCredit.Items(i).ToString)
                    If CCCredit.Contains(LCase("CCCredit")) Then
                        cb_CCCredit.SelectedIndex = i
                        Exit For
                    ElseIf CCCredit.Contains(LCase("CC Credit")) Then
                        cb_CCCredit.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        Else
            ' Unchecking hides the group, puts each combo back on its first item, and unticks
            ' Chk_Dr_Amt_as_CC_DR. Each of the three option checkboxes re-checks and shows the
            ' single-row total option when it is unchecked.
            Grp_CostCentres.Visible = False
            cb_Category.SelectedIndex = 0
            cb_CostCentre.SelectedIndex = 0
            cb_CCDebit.SelectedIndex = 0
            cb_CCCredit.SelectedIndex = 0
            Chk_Dr_Amt_as_CC_DR.Checked = False
            Chk_Services_TotalMultipleTransInSigleRow.Checked = True
            Chk_Services_TotalMultipleTransInSigleRow.Visible = True
        End If
    End Sub

    'Select Bill Wise Details
    Private Sub chk_BillWiseDetails_CheckedChanged(sender As Object, e As EventArgs) Handles chk_BillWiseDetails.CheckedChanged
        ' Uses the same first-match keyword search as the cost-centre option, applied to the five
        ' bill-wise combos.
        If chk_BillWiseDetails.Checked = True Then
            Grp_BillWise.Visible = True
            'BillType
            Dim BillType As String = ""
            Try
                For i As Integer = 0 To cb_BillType.Items.Count - 1
                    BillType = ""
                    BillType = LCase(cb_BillType.Items(i).ToString)
                    If BillType.Contains(LCase("BillType")) Then
                        cb_BillType.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            'Ref Name
            Dim Refname As String = ""
            Try
                For i As Integer = 0 To cb_RefName.Items.Count - 1
                    Refname = ""
                    Refname = LCase(cb_RefName.Items(i).ToString)
                    ' The match is loose: any item containing "ref", such as "Reference" or
                    ' "Prefix", is taken if it comes first.
                    If Refname.Contains(LCase("Ref")) Then
                        cb_RefName.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            'BW Debit
            Dim BWDebit As String = ""
            Try
                For i As Integer = 0 To cb_BWDebit.Items.Count - 1
                    BWDebit = ""
                    BWDebit = LCase(cb_BWDebit.Items(i).ToString)
                    ' As with the cost-centre combos, each item is tested for both "billdebit" and
                    ' "bill debit" before moving on.
                    If BWDebit.Contains(LCase("BillDebit")) Then
                        cb_BWDebit.SelectedIndex = i
                        Exit For
                    ElseIf BWDebit.Contains(LCase("Bill Debit")) Then
                        cb_BWDebit.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            'BW Credit
            Dim BWCredit As String = ""
            Try
                For i As Integer = 0 To cb_BWCredit.Items.Count - 1
                    BWCredit = ""
                    BWCredit = LCase(cb_BWCredit.Items(i).ToString)
                    If BWCredit.Contains(LCase("BillCredit")) Then
                        cb_BWCredit.SelectedIndex = i
                        Exit For
                    ElseIf BWCredit.Contains(LCase("Bill Credit")) Then
                        cb_BWCredit.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            'BW CreditPeriod
            Dim BWCP As String = ""
            Try
                For i As Integer = 0 To cb_CreditPeriod.Items.Count - 1
                    BWCP = ""
                    BWCP = LCase(cb_CreditPeriod.Items(i).ToString)
                    ' Only the unspaced "creditperiod" is tested, so a heading written as "Credit
                    ' Period" is not matched.
                    If BWCP.Contains(LCase("CreditPeriod")) Then
                        cb_CreditPeriod.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

        Else
            ' Each bill-wise combo that holds at least one item is reset to its first item;
            ' an empty one is left as it is.
            Grp_BillWise.Visible = False
            If cb_BillType.Items.Count > 0 Then cb_BillType.SelectedIndex = 0
            If cb_RefName.Items.Count > 0 Then cb_RefName.SelectedIndex = 0
            If cb_BWDebit.Items.Count > 0 Then cb_BWDebit.SelectedIndex = 0
            If cb_BWCredit.Items.Count > 0 Then cb_BWCredit.SelectedIndex = 0
            If cb_CreditPeriod.Items.Count > 0 Then cb_CreditPeriod.SelectedIndex = 0
            Chk_Services_TotalMultipleTransInSigleRow.Checked = True
            Chk_Services_TotalMultipleTransInSigleRow.Visible = True
        End If
    End Sub

    'Select Inventory Details
    Private Sub chk_InventoriesDetails_CheckedChanged(sender As Object, e As EventArgs) Handles chk_InventoriesDetails.CheckedChanged
        ' Load_Inventory_Columns runs before the searches so that cb_LedgerItem holds the current
        ' party choices when index 0 is picked below.
        If chk_InventoriesDetails.Checked = True Then
            Grp_Inventory.Visible = True
            Load_Inventory_Columns()

            'Item Name
            Dim ItemName As String = ""
            Try
                For i As Integer = 0 To cb_ItemName.Items.Count - 1
                    ItemName = ""
                    ItemName = LCase(cb_ItemName.Items(i).ToString)
                    ' Both spellings are checked for each item; the first item with either one
                    ' wins.
                    If ItemName.Contains(LCase("Item Name")) Then
                        cb_ItemName.SelectedIndex = i
                        Exit For
                    ElseIf ItemName.Contains(LCase("ItemName")) Then
                        cb_ItemName.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            'Quantity
            Dim Qty As String = ""
            Try
                For i As Integer = 0 To cb_Qty.Items.Count - 1
                    Qty = ""
                    Qty = LCase(cb_Qty.Items(i).ToString)
                    ' "qty" and "quantity" are both tested for each item before moving on.
                    If Qty.Contains(LCase("Qty")) Then
                        cb_Qty.SelectedIndex = i
                        Exit For
                    ElseIf Qty.Contains(LCase("Quantity")) Then
                        cb_Qty.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
            'UOM
            Dim UOM As String = ""
            Try
                For i As Integer = 0 To cb_UOM.Items.Count - 1
                    UOM = ""
                    UOM = LCase(cb_UOM.Items(i).ToString)
                    If UOM.Contains(LCase("UOM")) Then
                        cb_UOM.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            'Rate
            Dim Rate As String = ""
            Try
                For i As Integer = 0 To cb_Rate.Items.Count - 1
                    Rate = ""
                    Rate = LCase(cb_Rate.Items(i).ToString)
                    ' Any earlier item containing "rate", such as "Exchange Rate", is chosen ahead
                    ' of a later plain "Rate".
                    If Rate.Contains(LCase("Rate")) Then
                        cb_Rate.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            'Godown
            Dim Godown As String = ""
            Try
                For i As Integer = 0 To cb_Godown.Items.Count - 1
                    Godown = ""
                    Godown = LCase(cb_Godown.Items(i).ToString)
                    If Godown.Contains(LCase("Godown")) Then
                        cb_Godown.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            'LEDGER
            Try
                ' Picks the first ledger entry; if Load_Inventory_Columns left the combo empty,
                ' the index set throws and is ignored.
                cb_LedgerItem.SelectedIndex = 0
            Catch ex As Exception
            End Try

        Else
            ' Unchecking hides the group, resets the five inventory combos to their first item,
            ' and re-shows the single-row total option.
            Grp_Inventory.Visible = False
            cb_ItemName.SelectedIndex = 0
            cb_Qty.SelectedIndex = 0
            cb_UOM.SelectedIndex = 0
            cb_Rate.SelectedIndex = 0
            cb_Godown.SelectedIndex = 0
            Chk_Services_TotalMultipleTransInSigleRow.Checked = True
            Chk_Services_TotalMultipleTransInSigleRow.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the tip dialog modally; Using disposes the form once the dialog closes.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Using frm As New Frm_TCAAT_TipOftheDay
            frm.ShowDialog()
        End Using
    End Sub

#Region "All Combobox Keydown Procedures"
    ''' <summary>
    ''' Each handler in this region closes its combo's dropdown on any key press, so typing edits
    ''' the text without the list staying open. e.Handled is not set, so the key still reaches the
    ''' control.
    ''' </summary>
    Private Sub cb_SelectJVDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SelectJVDate.KeyDown
        cb_SelectJVDate.DroppedDown = False
    End Sub
    Private Sub cb_VchNumber_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_VchNumber.KeyDown
        cb_VchNumber.DroppedDown = False
    End Sub

    Private Sub cb_DrPartyName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_DrPartyName.KeyDown
        cb_DrPartyName.DroppedDown = False
    End Sub

    Private Sub cb_CrPartyName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CrPartyName.KeyDown
        cb_CrPartyName.DroppedDown = False
    End Sub

    Private Sub cb_vchType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_vchType.KeyDown
        cb_vchType.DroppedDown = False
    End Sub

    Private Sub cb_Narration_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Narration.KeyDown
        cb_Narration.DroppedDown = False
    End Sub

    Private Sub Cbo_LedgerWiseNarration_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerWiseNarration.KeyDown
        Cbo_LedgerWiseNarration.DroppedDown = False
    End Sub

    Private Sub cb_DrAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_DrAmt.KeyDown
        cb_DrAmt.DroppedDown = False
    End Sub

    Private Sub cb_CrAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CrAmt.KeyDown
        cb_CrAmt.DroppedDown = False
    End Sub

    Private Sub cb_Category_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Category.KeyDown
        cb_Category.DroppedDown = False
    End Sub

    Private Sub cb_CostCentre_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CostCentre.KeyDown
        cb_CostCentre.DroppedDown = False
    End Sub

    Private Sub cb_CCCredit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CCCredit.KeyDown
        cb_CCCredit.DroppedDown = False
    End Sub
    Private Sub cb_CCDebit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CCDebit.KeyDown
        cb_CCDebit.DroppedDown = False
    End Sub
    ''' <summary>
    ''' Same close-on-keypress rule, here for the cost-centre ledger and bill-wise combos.
    ''' </summary>
    Private Sub Cbo_CC_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_CC_LedgerName.KeyDown
        Cbo_CC_LedgerName.DroppedDown = False
    End Sub
    Private Sub cb_BillType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BillType.KeyDown
        cb_BillType.DroppedDown = False
    End Sub

    Private Sub cb_RefName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_RefName.KeyDown
        cb_RefName.DroppedDown = False
    End Sub

    Private Sub cb_BWDebit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BWDebit.KeyDown
        cb_BWDebit.DroppedDown = False
    End Sub

    Private Sub cb_BWCredit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BWCredit.KeyDown
        cb_BWCredit.DroppedDown = False
    End Sub

    Private Sub cb_CreditPeriod_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CreditPeriod.KeyDown
        cb_CreditPeriod.DroppedDown = False
    End Sub

    Private Sub cb_PurchaseInvoiceNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_PurchaseInvoiceNo.KeyDown
        cb_PurchaseInvoiceNo.DroppedDown = False
    End Sub

    Private Sub cb_TransType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_TransType.KeyDown
        cb_TransType.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Party, tax-registration and address combos follow the same pattern, one handler per control.
    ''' </summary>
    Private Sub cb_PartyLedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_PartyLedgerName.KeyDown
        cb_PartyLedgerName.DroppedDown = False
    End Sub

    Private Sub cb_ValueDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_ValueDate.KeyDown
        cb_ValueDate.DroppedDown = False
    End Sub

    Private Sub cb_BuyerName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BuyerName.KeyDown
        cb_BuyerName.DroppedDown = False
    End Sub

    Private Sub cb_EnteredBy_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_EnteredBy.KeyDown
        cb_EnteredBy.DroppedDown = False
    End Sub

    Private Sub cb_InstNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_InstNo.KeyDown
        cb_InstNo.DroppedDown = False
    End Sub

    Private Sub cb_GSTIN_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_GSTIN.KeyDown
        cb_GSTIN.DroppedDown = False
    End Sub

    Private Sub cb_GSTRegType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_GSTRegType.KeyDown
        cb_GSTRegType.DroppedDown = False
    End Sub

    Private Sub cb_Pan_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Pan.KeyDown
        cb_Pan.DroppedDown = False
    End Sub

    Private Sub cb_VatTinNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_VatTinNo.KeyDown
        cb_VatTinNo.DroppedDown = False
    End Sub

    Private Sub cb_CSTNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CSTNo.KeyDown
        cb_CSTNo.DroppedDown = False
    End Sub

    Private Sub cb_Address1_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Address1.KeyDown
        cb_Address1.DroppedDown = False
    End Sub

    Private Sub cb_Country_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Country.KeyDown
        cb_Country.DroppedDown = False
    End Sub

    Private Sub cb_StateName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_StateName.KeyDown
        cb_StateName.DroppedDown = False
    End Sub

    Private Sub cb_PlaceOfSupply_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_PlaceOfSupply.KeyDown
        cb_PlaceOfSupply.DroppedDown = False
    End Sub


    ''' <summary>
    ''' The inventory and ledger combos get the same handler; a new combo needs its own handler
    ''' added here to behave the same way.
    ''' </summary>
    Private Sub cb_ItemName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_ItemName.KeyDown
        cb_ItemName.DroppedDown = False
    End Sub

    Private Sub cb_Qty_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Qty.KeyDown
        cb_Qty.DroppedDown = False
    End Sub

    Private Sub cb_Rate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Rate.KeyDown
        cb_Rate.DroppedDown = False
    End Sub

    Private Sub cb_LedgerItem_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_LedgerItem.KeyDown
        cb_LedgerItem.DroppedDown = False
    End Sub

    Private Sub cb_UOM_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_UOM.KeyDown
        cb_UOM.DroppedDown = False
    End Sub


#End Region

End Class
