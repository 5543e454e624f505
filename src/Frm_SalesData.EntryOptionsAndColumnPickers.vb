' Handles the option controls of the sales data conversion form. Ticking cost-centre, bill-wise or
' inventory details shows that mapping group and, in each of its combos, selects the first column
' whose lowercased name contains a keyword; unticking hides the group and sets the combos back to
' their first item. For GST sales, IGST, CGST, SGST, discount, round-off and cess, an "option" box
' and an "as header" box exclude each other: the option box swaps a ledger text box for a combo
' whose pick is copied into the text box, and the header box disables both. Radio buttons choose
' which entry layout fills the shared container and whether the rate-wise ledger grids show; those
' grids get one row per distinct value of a chosen column of the active worksheet. Choosing the
' Statistics tab recounts dgv_SalesData, and connecting to the accounting program loads ledger
' columns into the rate-wise grids once.
Imports WINCER_GRD
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.FileIO
Imports Mixpanel
Imports WinCER_PF
Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Security.Cryptography.X509Certificates
Imports System.Data.OleDb
Imports Microsoft.Win32.SafeHandles
Imports System.Net.Http.Headers
Imports System.Windows.Forms.VisualStyles

Partial Public Class Frm_SalesData
    Inherits Form

    ''' <summary>
    ''' Checked, this shows the cost-centre group and searches four combos in turn, each in its own
    ''' Try, so an error in one search still lets the later ones run. Unchecked, it hides the group,
    ''' sets all four combos to index 0 and clears Chk_Dr_Amt_as_CC_DR.
    ''' </summary>
    Private Sub chk_CostCentreDetails_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CostCentreDetails.CheckedChanged
        If chk_CostCentreDetails.Checked = True Then
            Grp_CostCentres.Visible = True
            Dim ColFound As String = ""
            Try
                ' The match is a case-insensitive substring test on each item's text, and the
                ' first match in list order wins. For example, with items "----Select the
                ' column----", "Item Category", "Amount", index 1 is selected. If nothing matches,
                ' the combo keeps its current selection.
                For index1 As Integer = 0 To cb_Category.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_Category.Items(index1).ToString)
                    If ColFound.Contains(LCase("Category")) Then
                        cb_Category.SelectedIndex = index1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            'Select CostCentre
            ColFound = ""
            Try
                For index1 As Integer = 0 To cb_CostCentre.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_CostCentre.Items(index1).ToString)
                    ' Any item containing "centre" matches, so with "Cost Centre" listed before
                    ' "Centre Code", "Cost Centre" is picked because it comes first.
                    If ColFound.Contains(LCase("Centre")) Then
                        cb_CostCentre.SelectedIndex = index1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            'Select CCDebit
            ColFound = ""
            Try
                For index1 As Integer = 0 To cb_CCDebit.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_CCDebit.Items(index1).ToString)
                    ' Both spellings are tested on each item before moving on. An item named "CC
                    ' Debit" or "CCDebit" is taken, whichever comes first in the list.
                    If ColFound.Contains(LCase("CCDebit")) Then
                        cb_CCDebit.SelectedIndex = index1
                        Exit For
                    ElseIf ColFound.Contains(LCase("CC Debit")) Then
                        cb_CCDebit.SelectedIndex = index1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            'Select CCCredit
            ColFound = ""
            Try
                For index1 As Integer = 0 To cb_CCCredit.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_CCCredit.Items(index1).ToString)
                    ' This mirrors the debit search, with "cccredit" and "cc credit" as the
                    ' accepted spellings.
                    If ColFound.Contains(LCase("CCCredit")) Then
                        cb_CCCredit.SelectedIndex = index1
                        Exit For
                    ElseIf ColFound.Contains(LCase("CC Credit")) Then
                        cb_CCCredit.SelectedIndex = index1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        Else
            Grp_CostCentres.Visible = False
            cb_Category.SelectedIndex = 0
            cb_CostCentre.SelectedIndex = 0
            cb_CCDebit.SelectedIndex = 0
            cb_CCCredit.SelectedIndex = 0
            Chk_Dr_Amt_as_CC_DR.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' This is the bill-wise counterpart of the cost-centre handler. It runs five keyword searches,
    ''' each guarded separately; when unchecked, it hides the group and resets only the combos that
    ''' have items.
    ''' </summary>
    Private Sub ch_BillWiseDetails_CheckedChanged(sender As Object, e As EventArgs) Handles ch_BillWiseDetails.CheckedChanged
        If ch_BillWiseDetails.Checked = True Then
            Grp_BillWise.Visible = True
            Dim ColFound As String = ""
            Try
                For i As Integer = 0 To cb_BillType.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_BillType.Items(i).ToString)
                    If ColFound.Contains(LCase("BillType")) Then
                        cb_BillType.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            'Select Ref_Name
            ColFound = ""
            Try
                For index1 As Integer = 0 To cb_RefName.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_RefName.Items(index1).ToString)
                    ' "ref" is a short key, so any item containing those letters matches, not only
                    ' ones such as "Ref Name" or "Reference No". The earliest such item in the
                    ' list is selected.
                    If ColFound.Contains(LCase("Ref")) Then
                        cb_RefName.SelectedIndex = index1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            'Select BillDebit
            ColFound = ""
            Try
                For index1 As Integer = 0 To cb_BWDebit.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_BWDebit.Items(index1).ToString)
                    ' Either "billdebit" or "bill debit" in an item's text selects it for the
                    ' debit combo.
                    If ColFound.Contains(LCase("BillDebit")) Then
                        cb_BWDebit.SelectedIndex = index1
                        Exit For
                    ElseIf ColFound.Contains(LCase("Bill Debit")) Then
                        cb_BWDebit.SelectedIndex = index1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            'Select BillCredit
            ColFound = ""
            Try
                For index1 As Integer = 0 To cb_BWCredit.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_BWCredit.Items(index1).ToString)
                    If ColFound.Contains(LCase("BillCredit")) Then
                        cb_BWCredit.SelectedIndex = index1
                        Exit For
                    ElseIf ColFound.Contains(LCase("Bill Credit")) Then
                        cb_BWCredit.SelectedIndex = index1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            ColFound = ""
            Try
                For i As Integer = 0 To cb_CreditPeriod.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_CreditPeriod.Items(i).ToString)
                    ' Only the joined spelling "creditperiod" matches. A header written "Credit
                    ' Period" is not picked automatically.
                    If ColFound.Contains(LCase("CreditPeriod")) Then
                        cb_CreditPeriod.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        Else
            Grp_BillWise.Visible = False
            ' Only the combos that hold items are reset; an empty one is left as it is.
            If cb_BillType.Items.Count > 0 Then cb_BillType.SelectedIndex = 0
            If cb_RefName.Items.Count > 0 Then cb_RefName.SelectedIndex = 0
            If cb_BWDebit.Items.Count > 0 Then cb_BWDebit.SelectedIndex = 0
            If cb_BWCredit.Items.Count > 0 Then cb_BWCredit.SelectedIndex = 0
            If cb_CreditPeriod.Items.Count > 0 Then cb_CreditPeriod.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' This shows the inventory group and searches item name, quantity, UOM, rate and godown
    ''' columns the same way. cb_LedgerItem is not searched; it is always set to its first item.
    ''' When unchecked, the five searched combos go back to index 0.
    ''' </summary>
    Private Sub chk_InventoryDetails_CheckedChanged(sender As Object, e As EventArgs) Handles chk_InventoryDetails.CheckedChanged
        If chk_InventoryDetails.Checked = True Then
            Grp_Inventory.Visible = True
            Dim ColFound As String = ""
            Try
                For i As Integer = 0 To cb_ItemName.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_ItemName.Items(i).ToString)
                    If ColFound.Contains(LCase("Item Name")) Then
                        cb_ItemName.SelectedIndex = i
                        Exit For
                    ElseIf ColFound.Contains(LCase("ItemName")) Then
                        cb_ItemName.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            'Select Qty
            ColFound = ""
            Try
                For i As Integer = 0 To cb_Qty.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_Qty.Items(i).ToString)
                    ' Each item is tested for "qty" and then "quantity", so "Qty Sold" and "Total
                    ' Quantity" both qualify; the first qualifying item in the list wins.
                    If ColFound.Contains(LCase("Qty")) Then
                        cb_Qty.SelectedIndex = i
                        Exit For
                    ElseIf ColFound.Contains(LCase("Quantity")) Then
                        cb_Qty.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            'Select UOM
            ColFound = ""
            Try
                For i As Integer = 0 To cb_UOM.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_UOM.Items(i).ToString)
                    If ColFound.Contains(LCase("UOM")) Then
                        cb_UOM.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            ColFound = ""
            Try
                For i As Integer = 0 To cb_Rate.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_Rate.Items(i).ToString)
                    ' Any header containing "rate" matches, including a tax-rate column. Whichever
                    ' such column is listed first is the one selected.
                    If ColFound.Contains(LCase("Rate")) Then
                        cb_Rate.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            'Select Godown
            ColFound = ""
            Try
                For index1 As Integer = 0 To cb_Godown.Items.Count - 1
                    ColFound = ""
                    ColFound = LCase(cb_Godown.Items(index1).ToString)
                    If ColFound.Contains(LCase("Godown")) Then
                        cb_Godown.SelectedIndex = index1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            ' This runs after the searches, on every check, so a ledger/item choice made earlier
            ' is replaced by the first item.
            cb_LedgerItem.SelectedIndex = 0
        Else
            Grp_Inventory.Visible = False
            cb_ItemName.SelectedIndex = 0
            cb_Qty.SelectedIndex = 0
            cb_UOM.SelectedIndex = 0
            cb_Rate.SelectedIndex = 0
            cb_Godown.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Checked, the combo replaces the text box as the visible input. Unchecking "as header" first
    ''' fires that box's handler with Checked = False, which re-enables both inputs, so the visible
    ''' combo is usable.
    ''' </summary>
    Private Sub chk_GSTSalesOPtion_CheckedChanged(sender As Object, e As EventArgs) Handles chk_GSTSalesOPtion.CheckedChanged
        If chk_GSTSalesOPtion.Checked = True Then
            chk_GSTSalesasHeader.Checked = False
            cb_GSTSales.Visible = True
            txt_GSTSales.Visible = False

        Else
            cb_GSTSales.Visible = False
            txt_GSTSales.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Checking this unchecks the option box first. That fires the option handler, which makes the
    ''' text box visible and hides the combo; then both are disabled here. The net result is a
    ''' visible but disabled text box. Unchecking only re-enables and does not restore the option
    ''' box.
    ''' </summary>
    Private Sub chk_GSTSalesasHeader_CheckedChanged(sender As Object, e As EventArgs) Handles chk_GSTSalesasHeader.CheckedChanged
        If chk_GSTSalesasHeader.Checked = True Then
            chk_GSTSalesOPtion.Checked = False
            txt_GSTSales.Enabled = False
            cb_GSTSales.Enabled = False
        Else
            txt_GSTSales.Enabled = True
            cb_GSTSales.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The IGST pair works like the GST sales pair: the option box shows the combo, and the "as
    ''' ledger" box unchecks it and disables both inputs.
    ''' </summary>
    Private Sub chk_IGSTOPtion_CheckedChanged(sender As Object, e As EventArgs) Handles chk_IGSTOPtion.CheckedChanged
        If chk_IGSTOPtion.Checked = True Then
            chk_IGSTAsLedger.Checked = False
            txt_IGSTLedger.Visible = False
            cb_IGSTLedger.Visible = True

        Else
            txt_IGSTLedger.Visible = True
            cb_IGSTLedger.Visible = False
        End If
    End Sub
    Private Sub chk_IGSTAsLedger_CheckedChanged(sender As Object, e As EventArgs) Handles chk_IGSTAsLedger.CheckedChanged
        If chk_IGSTAsLedger.Checked = True Then
            chk_IGSTOPtion.Checked = False
            txt_IGSTLedger.Enabled = False
            cb_IGSTLedger.Enabled = False
        Else
            txt_IGSTLedger.Enabled = True
            cb_IGSTLedger.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' This is the CGST option box; it follows the same exclusive pairing with chk_CGSTasHeader.
    ''' </summary>
    Private Sub chk_CGSTOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CGSTOption.CheckedChanged
        If chk_CGSTOption.Checked = True Then
            chk_CGSTasHeader.Checked = False
            txt_CGSTLedger.Visible = False
            cb_CGSTLedger.Visible = True

        Else
            txt_CGSTLedger.Visible = True
            cb_CGSTLedger.Visible = False
        End If
    End Sub
    Private Sub chk_CGSTasHeader_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CGSTasHeader.CheckedChanged
        If chk_CGSTasHeader.Checked = True Then
            chk_CGSTOption.Checked = False
            txt_CGSTLedger.Enabled = False
            cb_CGSTLedger.Enabled = False
        Else
            txt_CGSTLedger.Enabled = True
            cb_CGSTLedger.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' This is the SGST option box; it follows the same exclusive pairing with chk_SGSTAsLedger.
    ''' </summary>
    Private Sub chk_SGSTOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SGSTOption.CheckedChanged
        If chk_SGSTOption.Checked = True Then
            chk_SGSTAsLedger.Checked = False
            txt_SGSTLedger.Visible = False
            cb_SGSTLedger.Visible = True

        Else
            txt_SGSTLedger.Visible = True
            cb_SGSTLedger.Visible = False
        End If
    End Sub
    Private Sub chk_SGSTAsLedger_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SGSTAsLedger.CheckedChanged
        If chk_SGSTAsLedger.Checked = True Then
            chk_SGSTOption.Checked = False
            txt_SGSTLedger.Enabled = False
            cb_SGSTLedger.Enabled = False
        Else
            txt_SGSTLedger.Enabled = True
            cb_SGSTLedger.Enabled = True
        End If
    End Sub

    Private Sub chk_discountOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_discountOption.CheckedChanged
        If chk_discountOption.Checked = True Then
            chk_discountAsHeader.Checked = False
            txt_DiscountLedger.Visible = False
            cb_discountLedger.Visible = True

        Else
            txt_DiscountLedger.Visible = True
            cb_discountLedger.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The round-off option box shows cb_roundoffLedger in place of the text box and unchecks
    ''' chk_roundoffAsHeader.
    ''' </summary>
    Private Sub chk_roundoffOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_roundoffOption.CheckedChanged
        If chk_roundoffOption.Checked = True Then
            chk_roundoffAsHeader.Checked = False
            txt_RoundOffLedger.Visible = False
            cb_roundoffLedger.Visible = True

        Else
            txt_RoundOffLedger.Visible = True
            cb_roundoffLedger.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' The method name says "AsLedger", but the Handles clause wires it to chk_discountAsHeader,
    ''' and that clause is what decides which control triggers it.
    ''' </summary>
    Private Sub chk_discountAsLedger_CheckedChanged(sender As Object, e As EventArgs) Handles chk_discountAsHeader.CheckedChanged
        If chk_discountAsHeader.Checked = True Then
            chk_discountOption.Checked = False
            txt_DiscountLedger.Enabled = False
            cb_discountLedger.Enabled = False
        Else
            txt_DiscountLedger.Enabled = True
            cb_discountLedger.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' As with discount, the name differs from the control it handles: chk_roundoffAsHeader.
    ''' </summary>
    Private Sub chk_roundoffAsLedger_CheckedChanged(sender As Object, e As EventArgs) Handles chk_roundoffAsHeader.CheckedChanged
        If chk_roundoffAsHeader.Checked = True Then
            chk_roundoffOption.Checked = False
            txt_RoundOffLedger.Enabled = False
            cb_roundoffLedger.Enabled = False
        Else
            txt_RoundOffLedger.Enabled = True
            cb_roundoffLedger.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Besides swapping the visible input, this enables cb_CessLedger. Unchecking chk_CessAsHeader
    ''' on the line before already leaves it enabled through that handler.
    ''' </summary>
    Private Sub chk_OthersOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_OthersOption.CheckedChanged
        If chk_OthersOption.Checked = True Then
            chk_CessAsHeader.Checked = False
            txt_CessLedger.Visible = False
            cb_CessLedger.Visible = True
            cb_CessLedger.Enabled = True
        Else
            txt_CessLedger.Visible = True
            cb_CessLedger.Visible = False
        End If
    End Sub

    Private Sub chk_CessAsHeader_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CessAsHeader.CheckedChanged
        If chk_CessAsHeader.Checked = True Then
            chk_OthersOption.Checked = False
            txt_CessLedger.Enabled = False
            cb_CessLedger.Enabled = False
        Else
            txt_CessLedger.Enabled = True
            cb_CessLedger.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' When a ledger is picked in the combo, its text goes into the text box. The text box is the
    ''' input shown once the option box is unchecked, so the last pick is kept there. Nothing is
    ''' copied when there is no selection.
    ''' </summary>
    Private Sub cb_IGSTLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_IGSTLedger.SelectedIndexChanged
        If cb_IGSTLedger.SelectedItem <> Nothing Then
            txt_IGSTLedger.Text = cb_IGSTLedger.SelectedItem.ToString
        End If
    End Sub

    Private Sub cb_CGSTLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CGSTLedger.SelectedIndexChanged
        If cb_CGSTLedger.SelectedItem <> Nothing Then
            txt_CGSTLedger.Text = cb_CGSTLedger.SelectedItem.ToString
        End If
    End Sub

    Private Sub cb_SGSTLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_SGSTLedger.SelectedIndexChanged
        If cb_SGSTLedger.SelectedItem <> Nothing Then
            txt_SGSTLedger.Text = cb_SGSTLedger.SelectedItem.ToString
        End If
    End Sub

    Private Sub cb_discountLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_discountLedger.SelectedIndexChanged
        If cb_discountLedger.SelectedItem <> Nothing Then
            txt_DiscountLedger.Text = cb_discountLedger.SelectedItem.ToString
        End If
    End Sub

    Private Sub cb_roundoffLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_roundoffLedger.SelectedIndexChanged
        If cb_roundoffLedger.SelectedItem <> Nothing Then
            txt_RoundOffLedger.Text = cb_roundoffLedger.SelectedItem.ToString
        End If
    End Sub

    Private Sub cb_CessLedger_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CessLedger.SelectedIndexChanged
        If cb_CessLedger.SelectedItem <> Nothing Then
            txt_CessLedger.Text = cb_CessLedger.SelectedItem.ToString
        End If
    End Sub

    ''' <summary>
    ''' This runs only on becoming checked. Unchecking the radio leaves the tab control, browse
    ''' group and delete button as they were.
    ''' </summary>
    Private Sub rb_ImportBankStatement_CheckedChanged(sender As Object, e As EventArgs) Handles rb_ImportBankStatement.CheckedChanged
        If rb_ImportBankStatement.Checked = True Then
            TabControl1.Enabled = True
            grp_BrowseData.Visible = True
            btn_DeleteUnwantedRows.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' This removes every row currently selected in dgv_SalesData. Any exception ends the loop
    ''' silently, leaving the rows removed so far gone. The Statistics tab recounts whatever remains
    ''' when it is next chosen.
    ''' </summary>
    Private Sub btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            For Each r As DataGridViewRow In dgv_SalesData.SelectedRows
                dgv_SalesData.Rows.Remove(r)
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cb_GSTSales_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_GSTSales.SelectedIndexChanged
        If cb_GSTSales.SelectedItem <> Nothing Then
            txt_GSTSales.Text = cb_GSTSales.SelectedItem.ToString
        End If
    End Sub
    '___________________ Dropped down false for clear background effect________

    Private Sub cb_SelectDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SelectDate.KeyDown
        cb_SelectDate.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Each KeyDown handler below closes its own combo's list in the same way. A combo is only
    ''' covered when its name appears in a Handles clause.
    ''' </summary>
    Private Sub cb_VchNumber_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_VchNumber.KeyDown
        cb_VchNumber.DroppedDown = False
    End Sub

    Private Sub cb_VchType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_VchType.KeyDown
        cb_VchType.DroppedDown = False
    End Sub

    Private Sub cb_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_LedgerName.KeyDown
        cb_LedgerName.DroppedDown = False
    End Sub

    Private Sub cb_CrAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CrAmt.KeyDown
        cb_CrAmt.DroppedDown = False
    End Sub

    Private Sub cb_IGSTAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_IGSTAmt.KeyDown
        cb_IGSTAmt.DroppedDown = False
    End Sub

    Private Sub cb_SGSTAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SGSTAmt.KeyDown
        cb_SGSTAmt.DroppedDown = False
    End Sub

    Private Sub cb_discountAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_discountAmt.KeyDown
        cb_discountAmt.DroppedDown = False
    End Sub

    Private Sub cb_roundoffAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_roundoffAmt.KeyDown
        cb_roundoffAmt.DroppedDown = False
    End Sub


    Private Sub cb_CessAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CessAmt.KeyDown
        cb_CessAmt.DroppedDown = False
    End Sub

    Private Sub cb_GSTSalesAmt2_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_GSTSalesAmt2.KeyDown
        cb_GSTSalesAmt2.DroppedDown = False
    End Sub

    Private Sub cb_IGSTAmt2_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_IGSTAmt2.KeyDown
        cb_IGSTAmt2.DroppedDown = False
    End Sub
    Private Sub cb_CGSTAmt_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CGSTAmt.KeyDown
        cb_CGSTAmt.DroppedDown = False
    End Sub

    Private Sub cb_SGSTAmt2_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SGSTAmt2.KeyDown
        cb_SGSTAmt2.DroppedDown = False
    End Sub
    Private Sub cb_CGSTAmt2_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CGSTAmt2.KeyDown
        cb_CGSTAmt2.DroppedDown = False
    End Sub

    Private Sub cb_CessAmt2_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CessAmt2.KeyDown
        cb_CessAmt2.DroppedDown = False
    End Sub

    Private Sub cb_ColumnToSegragateCGSTSGST_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_ColumnToSegragateCGSTSGST.KeyDown
        cb_ColumnToSegragateCGSTSGST.DroppedDown = False
    End Sub

    Private Sub cb_ColumnToSegragateIGST_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_ColumnToSegragateIGST.KeyDown
        cb_ColumnToSegragateIGST.DroppedDown = False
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

    Private Sub cb_Narration_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Narration.KeyDown
        cb_Narration.DroppedDown = False
    End Sub

    Private Sub Cbo_LedgerWiseNarration_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerWiseNarration.KeyDown
        Cbo_LedgerWiseNarration.DroppedDown = False
    End Sub

    Private Sub cb_CreditPeriod_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CreditPeriod.KeyDown
        cb_CreditPeriod.DroppedDown = False
    End Sub

    Private Sub cb_SalesRefNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SalesRefNo.KeyDown
        cb_SalesRefNo.DroppedDown = False
    End Sub

    Private Sub cb_TransType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_TransType.KeyDown
        cb_TransType.DroppedDown = False
    End Sub

    Private Sub cb_BillDueDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BillDueDate.KeyDown
        cb_BillDueDate.DroppedDown = False
    End Sub

    Private Sub cb_PartyName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_PartyName.KeyDown
        cb_PartyName.DroppedDown = False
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

    Private Sub cb_GSTSales_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_GSTSales.KeyDown
        cb_GSTSales.DroppedDown = False
    End Sub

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

    Private Sub cb_Godown_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Godown.KeyDown
        cb_Godown.DroppedDown = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim obj As New Frm_TCAAT_TipOftheDay
        ' ShowDialog opens the tip form modally, so this form waits until it is closed.
        obj.ShowDialog()
    End Sub

    Private Sub cb_CompanyName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CompanyName.SelectedIndexChanged
        Try
            ' As in the other conversion forms: the picked company goes into txt_CompanyName, which
            ' the conversion reads. With no selection the text box keeps its value.
            txt_CompanyName.Text = cb_CompanyName.SelectedItem.ToString
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btn_AdditionalDetails_Click(sender As Object, e As EventArgs) Handles btn_AdditionalDetails.Click
        Try
            ' TabPage1 holds the GSTIN, registration type, place of supply and reference columns; the
            ' button is hidden once the page is shown, as when saved settings show it.
            Me.TabControl1.TabPages.Add(Me.TabPage1)
            Me.TabControl1.SelectedTab = TabPage1
            ' Hiding the button after the page is added stops a second click from adding TabPage1
            ' again. Any error while adding is swallowed, and the button stays visible in that
            ' case.
            btn_AdditionalDetails.Visible = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btn_Help_Click(sender As Object, e As EventArgs) Handles btn_Help.Click
        Try
            ' This opens the "ST_DataConversion.html" topic of the help file named by
            ' TCAAT_gReHelpFile. If the file cannot be opened, the error is ignored.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ST_DataConversion.html")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shows the entry group of the chosen layout filling the shared container and hides the other
    ''' two, the same layout the saved settings restore.
    ''' </summary>
    Private Sub ShowEntryLayout(ByVal shown As GroupBox)
        ' Only the group passed in is visible and docked Fill; the other two are hidden and
        ' undocked, so they never compete for the space. For example,
        ' ShowEntryLayout(grp_MultipleRowsEntry) hides Grp_SingleEntry and
        ' grp_MultipleColumnsEntry and fills the space with the rows group. The Is test compares
        ' references, not names.
        For Each grp As GroupBox In New GroupBox() {Grp_SingleEntry, grp_MultipleRowsEntry, grp_MultipleColumnsEntry}
            grp.Visible = (grp Is shown)
            grp.Dock = If(grp Is shown, DockStyle.Fill, DockStyle.None)
        Next
    End Sub

    Private Sub rb_SingleTrans_CheckedChanged(sender As Object, e As EventArgs) Handles rb_SingleTrans.CheckedChanged
        ' CheckedChanged also fires when this radio is cleared, so the layout changes only on the
        ' radio that became checked.
        If rb_SingleTrans.Checked = True Then ShowEntryLayout(Grp_SingleEntry)
    End Sub

    Private Sub rb_MultipleTrans_CheckedChanged(sender As Object, e As EventArgs) Handles rb_MultipleTrans.CheckedChanged
        ' Any choice other than rows takes the multiple-columns layout, as with saved settings.
        If rb_MultipleTrans.Checked = True Then ShowEntryLayout(If(rb_MultipleRows.Checked, grp_MultipleRowsEntry, grp_MultipleColumnsEntry))
    End Sub

    Private Sub rb_MultipleRows_CheckedChanged(sender As Object, e As EventArgs) Handles rb_MultipleRows.CheckedChanged
        ' This requires rb_MultipleTrans to be checked. Switching between rows and columns while
        ' single entry is chosen leaves the single-entry layout in place; the choice takes effect
        ' when rb_MultipleTrans is next checked.
        If rb_MultipleRows.Checked = True AndAlso rb_MultipleTrans.Checked = True Then ShowEntryLayout(grp_MultipleRowsEntry)
    End Sub

    Private Sub rb_MultipleColumns_CheckedChanged(sender As Object, e As EventArgs) Handles rb_MultipleColumns.CheckedChanged
        If rb_MultipleColumns.Checked = True AndAlso rb_MultipleTrans.Checked = True Then ShowEntryLayout(grp_MultipleColumnsEntry)
    End Sub
    ''' <summary>
    ''' Both radios trigger this handler, and visibility is read from rb_AutoEntry alone. Choosing
    ''' manual entry therefore hides the grids, and choosing auto shows them.
    ''' </summary>
    Private Sub rb_AutoEntry_CheckedChanged(sender As Object, e As EventArgs) Handles rb_AutoEntry.CheckedChanged, rb_ManualEntry.CheckedChanged
        ' The rate-wise ledger grids serve the automatic entry only.
        grp_AutoMultiple.Visible = rb_AutoEntry.Checked
    End Sub

    ''' <summary>
    ''' This is wired to Click, so setting Checked in code does not run it;
    ''' cb_IGSTAmt2_SelectedIndexChanged calls it directly after checking rb_ParentIGST. Each combo
    ''' and grid follows its own radio, so with neither radio checked, all four are hidden.
    ''' </summary>
    Private Sub rb_ParentIGST_Click(sender As Object, e As EventArgs) Handles rb_ParentIGST.Click, rb_ParentSGSTCGST.Click
        ' Shows the rate-wise grid of the chosen tax.
        cb_ColumnToSegragateIGST.Visible = rb_ParentIGST.Checked
        dgv_SegrgatedDataIGST.Visible = rb_ParentIGST.Checked
        cb_ColumnToSegragateCGSTSGST.Visible = rb_ParentSGSTCGST.Checked
        dgv_SegrgatedDataCGSTSGST.Visible = rb_ParentSGSTCGST.Checked
    End Sub

    Private Sub cb_ColumnToSegragateIGST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_ColumnToSegragateIGST.SelectedIndexChanged
        ' A new column choice rebuilds the IGST grid's rate rows from the sheet.
        FillRatesOfColumn(dgv_SegrgatedDataIGST, cb_ColumnToSegragateIGST)
    End Sub

    Private Sub cb_ColumnToSegragateCGSTSGST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_ColumnToSegragateCGSTSGST.SelectedIndexChanged
        ' A new column choice rebuilds the CGST/SGST grid's rate rows from the sheet.
        FillRatesOfColumn(dgv_SegrgatedDataCGSTSGST, cb_ColumnToSegragateCGSTSGST)
    End Sub

    ''' <summary>
    ''' Lists each distinct rate of the chosen column of the active sheet in the first column of a
    ''' rate-wise grid, one row per rate, for the user to name its ledgers.
    ''' </summary>
    Private Sub FillRatesOfColumn(ByVal grid As DataGridView, ByVal cb As ComboBox)
        Try
            ' With no choice, or the placeholder chosen, the grid is left as it was, including any
            ' rows from an earlier column.
            If cb.SelectedItem Is Nothing OrElse cb.SelectedItem.ToString() = "----Select the column----" Then Exit Sub
            ' The read-only "Rate" column is inserted at position 0 only if missing, so ledger
            ' columns added to the grid elsewhere stay after it.
            If Not grid.Columns.Contains("Rate") Then
                grid.Columns.Insert(0, New DataGridViewTextBoxColumn With {.Name = "Rate", .HeaderText = "Rate", .ReadOnly = True})
            End If
            ' All rows are cleared before the sheet is read, so an earlier list, and any ledger
            ' names typed against it, is dropped.
            grid.Rows.Clear()
            ' The sheet read is whichever worksheet of the host application is active at this
            ' moment.
            Dim sheet = Globals.ThisAddIn.Application.ActiveSheet
            Dim rateCol As Integer = 0
            For c As Integer = 1 To sheet.UsedRange.Columns.Count
                ' Row 1 holds the headers. Each header has every "#" turned into "." before an
                ' exact, case-sensitive comparison, so a header "GST#Rate" matches the item
                ' "GST.Rate". The first matching column wins.
                If Convert.ToString(sheet.Cells(1, c).Value).Replace("#", ".") = cb.SelectedItem.ToString() Then rateCol = c : Exit For
            Next
            ' If no header matches, the grid keeps only its columns and has no rows.
            If rateCol = 0 Then Exit Sub
            Dim rates As New List(Of String)
            ' Data rows start at row 2. Values are trimmed, blanks are skipped and repeats are
            ' dropped by exact string comparison, keeping first-seen order. For example, cells 18,
            ' 12, 18, "", 5 give rows 18, 12, 5. "18" and "18.0" would count as two rates.
            For r As Integer = 2 To sheet.UsedRange.Rows.Count
                Dim rate As String = Convert.ToString(sheet.Cells(r, rateCol).Value).Trim()
                If rate <> "" AndAlso Not rates.Contains(rate) Then rates.Add(rate)
            Next
            For Each rate As String In rates
                ' Rows.Add() returns the index of the new row, which is used to set its Rate cell.
                grid.Rows(grid.Rows.Add()).Cells("Rate").Value = rate
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rows deleted on the Fill Data tab change the totals, so the Statistics tab counts the grid
    ''' again each time it is chosen, with the same routine Convert Data used for the type.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            ' This handler also fires for every other tab, so it returns unless the tab named
            ' "tab_Statistics" is now selected.
            If TabControl1.SelectedTab Is Nothing OrElse TabControl1.SelectedTab.Name <> "tab_Statistics" Then Exit Sub
            If dgv_SalesData.Rows.Count = 0 Then Exit Sub
            ' Sales, delivery note or multiple-transaction entry use GetStatistics; every other
            ' choice uses SalesPurchGetStatistics. Or evaluates all three checks.
            If rb_Sales.Checked = True Or Rb_DeliveryNote.Checked = True Or rb_MultipleTrans.Checked = True Then
                GetStatistics()
            Else
                Call SalesPurchGetStatistics()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An IGST amount column means IGST rows, whose ledgers come from the IGST rate-wise grid: in
    ''' automatic entry that grid is the one shown, and the rate column's error is cleared.
    ''' </summary>
    Private Sub cb_IGSTAmt2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_IGSTAmt2.SelectedIndexChanged
        Try
            If cb_IGSTAmt2.SelectedItem Is Nothing OrElse cb_IGSTAmt2.SelectedItem.ToString() = "----Select the column----" Then Exit Sub
            ' Setting an empty message removes the error icon shown on the IGST rate-column combo.
            ErrorProvider1.SetError(cb_ColumnToSegragateIGST, "")
            ' In automatic entry, checking rb_ParentIGST in code does not raise its Click event,
            ' so the Click handler is called directly to show the IGST grid and hide the CGST/SGST
            ' one.
            If rb_AutoEntry.Checked = True Then
                rb_ParentIGST.Checked = True
                rb_ParentIGST_Click(rb_ParentIGST, EventArgs.Empty)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Connected, the rate-wise grids take their ledger columns from the accounting program's
    ''' ledgers, as Convert Data prepares them, and the parent-tax choices show with them.
    ''' </summary>
    Private Sub chk_ConnectToTallyTransType_CheckedChanged(sender As Object, e As EventArgs) Handles chk_ConnectToTallyTransType.CheckedChanged
        Try
            ' The parent-tax radios follow the box in both directions. Unchecking only hides them
            ' and leaves any ledger columns already loaded in the grids.
            rb_ParentIGST.Visible = chk_ConnectToTallyTransType.Checked
            rb_ParentSGSTCGST.Visible = chk_ConnectToTallyTransType.Checked
            If chk_ConnectToTallyTransType.Checked = True Then
                ' Each grid loads its ledger columns only while it lacks a "GSTSalesLedger"
                ' column. Once that column exists, ticking the box again does not reload that
                ' grid.
                If dgv_SegrgatedDataCGSTSGST.Columns.Contains("GSTSalesLedger") = False Then GetledgersForSegregated("CGSTSGST")
                If dgv_SegrgatedDataIGST.Columns.Contains("GSTSalesLedger") = False Then GetledgersForSegregated("IGST")
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
