' Sets up a form where, for each ledger field, the user either picks a name from a combo box or
' types it into a text box, or switches the field off. On load it resets stored values and column
' details. When the Tally connection status is "Yes", it hides the option checkboxes and, if Tally
' is open, shows the combo boxes in place of the text boxes. Each field has a pair of checkboxes
' that exclude each other: the option box swaps combo and text box, and the header box disables
' both. Setting one box of a pair from code raises its partner's CheckedChanged handler, so the
' handlers run in cascades.
Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Dr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both setup calls share one Try, so if ClearAdditionalLedgerValues throws, loadcolumndetails
    ''' is skipped and the exception is swallowed without notice.
    ''' </summary>
    Private Sub Frm_ServiceJrnl_AdditionalLedgers_Dr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Call ClearAdditionalLedgerValues()
            Call loadcolumndetails()
        Catch ex As Exception
        End Try

        ' Only the exact string "Yes" takes this branch; any other status leaves the checkboxes
        ' visible and the inputs unchanged.
        If ConnectTally_Status = "Yes" Then
            ' Only visibility changes here; the Checked values stay as they are, so no handler
            ' fires and the combo or text visibility below is set directly.
            chk_GSTSalesOPtion.Visible = False
            chk_IGSTOPtion.Visible = False
            chk_SGSTOption.Visible = False
            chk_CGSTOption.Visible = False
            chk_OthersOption.Visible = False
            chk_discountOption.Visible = False
            Chk_LedgerName1.Visible = False
            Chk_LedgerName2.Visible = False
            Chk_LedgerName3.Visible = False
            Chk_LedgerName4.Visible = False
            chk_GSTSalesasHeader.Visible = False
            chk_IGSTAsLedger.Visible = False
            chk_SGSTAsLedger.Visible = False
            chk_CGSTasHeader.Visible = False
            chk_CessAsHeader.Visible = False
            chk_discountAsHeader.Visible = False
            Chk_LedgerNameAmt1.Visible = False
            Chk_LedgerNameAmt2.Visible = False
            Chk_LedgerNameAmt3.Visible = False
            Chk_LedgerNameAmt4.Visible = False
            Try
                ' The result is read from TallyNtOpen after this call; when it is "Yes" nothing
                ' more is done and the inputs keep the visibility they already had.
                Call CheckIfTallyOpen()
                If TallyNtOpen = "Yes" Then
                Else
                    ' GetSalesLedgers runs before any combo box is made visible; each field then
                    ' switches from its text box to its combo box.
                    Call GetSalesLedgers()
                    cb_CessLedger.Visible = True
                    txt_CessLedger.Visible = False
                    cb_CGSTLedger.Visible = True
                    txt_CGSTLedger.Visible = False
                    cb_IGSTLedger.Visible = True
                    txt_IGSTLedger.Visible = False
                    cb_SGSTLedger.Visible = True
                    txt_SGSTLedger.Visible = False
                    cb_discountLedger.Visible = True
                    txt_DiscountLedger.Visible = False
                    cb_GSTSales.Visible = True
                    txt_GSTSales.Visible = False
                    Cbo_LedgerName1.Visible = True
                    Txt_LedgerName1.Visible = False
                    Cbo_LedgerName2.Visible = True
                    Txt_LedgerName2.Visible = False
                    Cbo_LedgerName3.Visible = True
                    Txt_LedgerName3.Visible = False
                    Cbo_LedgerName4.Visible = True
                    Txt_LedgerName4.Visible = False
                End If
            Catch ex As Exception
                ' Any exception from the Tally check or the ledger fetch lands here and turns
                ' screen updating back on in the host add-in application; controls keep whatever
                ' state they had reached when the exception was thrown.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        End If
        Try
            ' Reset on every load whatever the Tally status; the surrounding Try swallows any
            ' exception from the assignment.
            btnAddDr = False
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checked means pick from the combo box, unchecked means type into the text box; exactly one
    ''' of the two is visible after this handler.
    ''' </summary>
    Private Sub chk_GSTSalesOPtion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_GSTSalesOPtion.CheckedChanged
        If chk_GSTSalesOPtion.Checked Then
            ' Clearing the header box raises its handler, which re-enables both inputs, so
            ' choosing the combo never leaves it disabled.
            chk_GSTSalesasHeader.Checked = False
            cb_GSTSales.Visible = True
            txt_GSTSales.Visible = False
        Else
            cb_GSTSales.Visible = False
            txt_GSTSales.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Header mode switches the field off by disabling both inputs without changing which one is
    ''' visible.
    ''' </summary>
    Private Sub chk_GSTSalesasHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_GSTSalesasHeader.CheckedChanged
        If chk_GSTSalesasHeader.Checked Then
            ' If the option box was checked, this raises its handler, which shows the text box and
            ' hides the combo before the disabling below. For example, with the option on, ticking
            ' the header box leaves a visible but disabled text box.
            chk_GSTSalesOPtion.Checked = False
            txt_GSTSales.Enabled = False
            cb_GSTSales.Enabled = False
        Else
            txt_GSTSales.Enabled = True
            cb_GSTSales.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Same combo and text swap as the sales ledger, applied to the IGST inputs; the CGST, SGST,
    ''' discount, cess and ledger-name handlers below repeat this pattern on their own controls.
    ''' </summary>
    Private Sub chk_IGSTOPtion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_IGSTOPtion.CheckedChanged
        If chk_IGSTOPtion.Checked Then
            chk_IGSTAsLedger.Checked = False
            txt_IGSTLedger.Visible = False
            cb_IGSTLedger.Visible = True
        Else
            txt_IGSTLedger.Visible = True
            cb_IGSTLedger.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Paired with chk_IGSTOPtion; each unchecks the other, so at most one of the two remains
    ''' checked after either handler runs.
    ''' </summary>
    Private Sub chk_IGSTAsLedger_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_IGSTAsLedger.CheckedChanged
        If chk_IGSTAsLedger.Checked Then
            chk_IGSTOPtion.Checked = False
            txt_IGSTLedger.Enabled = False
            cb_IGSTLedger.Enabled = False
        Else
            txt_IGSTLedger.Enabled = True
            cb_IGSTLedger.Enabled = True
        End If
    End Sub
    Private Sub chk_CGSTOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_CGSTOption.CheckedChanged
        If chk_CGSTOption.Checked Then
            chk_CGSTasHeader.Checked = False
            txt_CGSTLedger.Visible = False
            cb_CGSTLedger.Visible = True
        Else
            txt_CGSTLedger.Visible = True
            cb_CGSTLedger.Visible = False
        End If
    End Sub
    Private Sub chk_CGSTasHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_CGSTasHeader.CheckedChanged
        If chk_CGSTasHeader.Checked Then
            chk_CGSTOption.Checked = False
            txt_CGSTLedger.Enabled = False
            cb_CGSTLedger.Enabled = False
        Else
            txt_CGSTLedger.Enabled = True
            cb_CGSTLedger.Enabled = True
        End If
    End Sub
    Private Sub chk_SGSTOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_SGSTOption.CheckedChanged
        If chk_SGSTOption.Checked Then
            chk_SGSTAsLedger.Checked = False
            txt_SGSTLedger.Visible = False
            cb_SGSTLedger.Visible = True
        Else
            txt_SGSTLedger.Visible = True
            cb_SGSTLedger.Visible = False
        End If
    End Sub
    Private Sub chk_SGSTAsLedger_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_SGSTAsLedger.CheckedChanged
        If chk_SGSTAsLedger.Checked Then
            chk_SGSTOption.Checked = False
            txt_SGSTLedger.Enabled = False
            cb_SGSTLedger.Enabled = False
        Else
            txt_SGSTLedger.Enabled = True
            cb_SGSTLedger.Enabled = True
        End If
    End Sub
    Private Sub chk_discountOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_discountOption.CheckedChanged
        If chk_discountOption.Checked Then
            chk_discountAsHeader.Checked = False
            txt_DiscountLedger.Visible = False
            cb_discountLedger.Visible = True
        Else
            txt_DiscountLedger.Visible = True
            cb_discountLedger.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' This handler is wired to chk_discountAsHeader, the partner of chk_discountOption, and
    ''' disables both discount inputs.
    ''' </summary>
    Private Sub chk_discountAsLedger_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_discountAsHeader.CheckedChanged
        If chk_discountAsHeader.Checked Then
            chk_discountOption.Checked = False
            txt_DiscountLedger.Enabled = False
            cb_discountLedger.Enabled = False
        Else
            txt_DiscountLedger.Enabled = True
            cb_discountLedger.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' The others option is paired with the cess header box and controls the cess ledger inputs.
    ''' </summary>
    Private Sub chk_OthersOption_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_OthersOption.CheckedChanged
        If chk_OthersOption.Checked Then
            chk_CessAsHeader.Checked = False
            txt_CessLedger.Visible = False
            cb_CessLedger.Visible = True
        Else
            txt_CessLedger.Visible = True
            cb_CessLedger.Visible = False
        End If
    End Sub
    Private Sub chk_CessAsHeader_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_CessAsHeader.CheckedChanged
        If chk_CessAsHeader.Checked Then
            chk_OthersOption.Checked = False
            txt_CessLedger.Enabled = False
            cb_CessLedger.Enabled = False
        Else
            txt_CessLedger.Enabled = True
            cb_CessLedger.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Checked shows Cbo_LedgerName1 and unchecked shows Txt_LedgerName1; clearing
    ''' Chk_LedgerNameAmt1 first re-enables both.
    ''' </summary>
    Private Sub Chk_LedgerName1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerName1.CheckedChanged
        If Chk_LedgerName1.Checked Then
            Chk_LedgerNameAmt1.Checked = False
            Txt_LedgerName1.Visible = False
            Cbo_LedgerName1.Visible = True
        Else
            Txt_LedgerName1.Visible = True
            Cbo_LedgerName1.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Chk_LedgerNameAmt1 is the disable box for ledger name 1. Clearing Chk_LedgerName1 raises its
    ''' handler, which shows the text box before both inputs are disabled.
    ''' </summary>
    Private Sub Chk_LedgerNameAmt1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_LedgerNameAmt1.CheckedChanged
        If Chk_LedgerNameAmt1.Checked Then
            Chk_LedgerName1.Checked = False
            Txt_LedgerName1.Enabled = False
            Cbo_LedgerName1.Enabled = False
        Else
            Txt_LedgerName1.Enabled = True
            Cbo_LedgerName1.Enabled = True
        End If
    End Sub
End Class
