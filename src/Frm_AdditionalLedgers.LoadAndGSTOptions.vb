' Sets up the form for choosing extra ledgers (GST sales, IGST, SGST, CGST, cess/others, discount
' and four numbered ledger names), where each row takes its name from either a combo box or a text
' box. On load it clears the shared additional-ledger values and loads column details. When
' ConnectTally_Status is "Yes" and CheckIfTallyOpen reports success, it hides every option
' checkbox and switches all ten rows to combo boxes. Each row has a pair of checkboxes: the
' "option" box swaps between combo and text box, and the "header/ledger" box disables both inputs.
' Checking one box of a pair clears the other, and that change runs the other box's handler.
' Finally the Dr/Cr radio buttons are defaulted from StatusOfSalesPurchases.
Partial Public Class Frm_AdditionalLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Frm_AdditionalLedgers_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Any exception from this call or from loadcolumndetails is shown to the user. The form
            ' still opens, and the later steps still run.
            GlobalVariable1.ClearAdditionalLedgerValues()

            ' Runs only if ClearAdditionalLedgerValues returned without throwing, because both
            ' calls share one Try block.
            loadcolumndetails()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
        ' Hiding the checkboxes leaves their Checked values unchanged, so no CheckedChanged
        ' handler fires here, and the user cannot change the combo/text choice for any row
        ' afterwards.
        If ConnectTally_Status = "Yes" Then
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
                ' CheckIfTallyOpen sets TallyNtOpen. If it is "Yes", nothing happens here: the
                ' checkboxes stay hidden and each row keeps the input visibility set in the
                ' designer.
                CheckIfTallyOpen()
                If TallyNtOpen = "Yes" Then
                Else
                    ' GetSalesLedgers runs before the combo boxes are shown. Each of the ten rows
                    ' then shows its combo box and hides its text box, matching what a checked
                    ' option box would produce.
                    GetSalesLedgers()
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
                ' An exception from the connection check or the ledger fetch is not shown to the
                ' user. The handler only sets ScreenUpdating back to True, and loading carries on
                ' to the Dr/Cr defaults.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        End If
        ' "Sales" selects Cr on all ten ledger rows and "Purchases" selects Dr. Any other value,
        ' including an empty one, leaves the designer's selections in place.
        If StatusOfSalesPurchases = "Sales" Then
            RB_Ledger1_Cr.Checked = True
            RB_Ledger2_Cr.Checked = True
            RB_Ledger3_Cr.Checked = True
            RB_Ledger4_Cr.Checked = True
            RB_Ledger5_Cr.Checked = True
            RB_Ledger6_Cr.Checked = True
            RB_Ledger7_Cr.Checked = True
            RB_Ledger8_Cr.Checked = True
            RB_Ledger9_Cr.Checked = True
            RB_Ledger10_Cr.Checked = True
        ElseIf StatusOfSalesPurchases = "Purchases" Then
            RB_Ledger1_Dr.Checked = True
            RB_Ledger2_Dr.Checked = True
            RB_Ledger3_Dr.Checked = True
            RB_Ledger4_Dr.Checked = True
            RB_Ledger5_Dr.Checked = True
            RB_Ledger6_Dr.Checked = True
            RB_Ledger7_Dr.Checked = True
            RB_Ledger8_Dr.Checked = True
            RB_Ledger9_Dr.Checked = True
            RB_Ledger10_Dr.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' When the option box is checked, it clears the header box, and that box's handler re-enables
    ''' both inputs. Example: header checked with inputs disabled, user ticks the option box, header
    ''' clears, both inputs are enabled, and the combo box appears ready to use.
    ''' </summary>
    Private Sub chk_GSTSalesOPtion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_GSTSalesOPtion.CheckedChanged
        If chk_GSTSalesOPtion.Checked Then
            chk_GSTSalesasHeader.Checked = False
            cb_GSTSales.Visible = True
            txt_GSTSales.Visible = False
        Else
            cb_GSTSales.Visible = False
            txt_GSTSales.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Clearing the option box first triggers its Else branch, which shows txt_GSTSales and hides
    ''' cb_GSTSales. Both inputs are then disabled, so a header row always ends up showing its
    ''' disabled text box.
    ''' </summary>
    Private Sub chk_GSTSalesasHeader_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_GSTSalesasHeader.CheckedChanged
        If chk_GSTSalesasHeader.Checked Then
            chk_GSTSalesOPtion.Checked = False
            txt_GSTSales.Enabled = False
            cb_GSTSales.Enabled = False
        Else
            txt_GSTSales.Enabled = True
            cb_GSTSales.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as the GST sales option box, applied to the IGST inputs and their partner
    ''' chk_IGSTAsLedger.
    ''' </summary>
    Private Sub chk_IGSTOPtion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_IGSTOPtion.CheckedChanged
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
    ''' Clears chk_IGSTOPtion, whose handler shows the text box, and then disables both IGST inputs.
    ''' </summary>
    Private Sub chk_IGSTAsLedger_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_IGSTAsLedger.CheckedChanged
        If chk_IGSTAsLedger.Checked Then
            chk_IGSTOPtion.Checked = False
            txt_IGSTLedger.Enabled = False
            cb_IGSTLedger.Enabled = False
        Else
            txt_IGSTLedger.Enabled = True
            cb_IGSTLedger.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for CGST, paired with chk_CGSTasHeader.
    ''' </summary>
    Private Sub chk_CGSTOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_CGSTOption.CheckedChanged
        If chk_CGSTOption.Checked Then
            chk_CGSTasHeader.Checked = False
            txt_CGSTLedger.Visible = False
            cb_CGSTLedger.Visible = True
        Else
            txt_CGSTLedger.Visible = True
            cb_CGSTLedger.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Clears chk_CGSTOption, so the CGST row falls back to its text box, and then disables both
    ''' CGST inputs.
    ''' </summary>
    Private Sub chk_CGSTasHeader_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_CGSTasHeader.CheckedChanged
        If chk_CGSTasHeader.Checked Then
            chk_CGSTOption.Checked = False
            txt_CGSTLedger.Enabled = False
            cb_CGSTLedger.Enabled = False
        Else
            txt_CGSTLedger.Enabled = True
            cb_CGSTLedger.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Same pattern for SGST, paired with chk_SGSTAsLedger.
    ''' </summary>
    Private Sub chk_SGSTOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_SGSTOption.CheckedChanged
        If chk_SGSTOption.Checked Then
            chk_SGSTAsLedger.Checked = False
            txt_SGSTLedger.Visible = False
            cb_SGSTLedger.Visible = True
        Else
            txt_SGSTLedger.Visible = True
            cb_SGSTLedger.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Clears chk_SGSTOption, so the SGST row falls back to its text box, and then disables both
    ''' SGST inputs.
    ''' </summary>
    Private Sub chk_SGSTAsLedger_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_SGSTAsLedger.CheckedChanged
        If chk_SGSTAsLedger.Checked Then
            chk_SGSTOption.Checked = False
            txt_SGSTLedger.Enabled = False
            cb_SGSTLedger.Enabled = False
        Else
            txt_SGSTLedger.Enabled = True
            cb_SGSTLedger.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Same pattern for the discount row, paired with chk_discountAsHeader.
    ''' </summary>
    Private Sub chk_discountOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_discountOption.CheckedChanged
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
    ''' Despite its name, this handler is wired to chk_discountAsHeader. It clears the discount
    ''' option box and disables both discount inputs.
    ''' </summary>
    Private Sub chk_discountAsLedger_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_discountAsHeader.CheckedChanged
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
    ''' chk_OthersOption drives the cess inputs, and its partner box is chk_CessAsHeader.
    ''' </summary>
    Private Sub chk_OthersOption_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_OthersOption.CheckedChanged
        If chk_OthersOption.Checked Then
            chk_CessAsHeader.Checked = False
            txt_CessLedger.Visible = False
            cb_CessLedger.Visible = True
        Else
            txt_CessLedger.Visible = True
            cb_CessLedger.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Clears chk_OthersOption, so the cess row shows its text box, and then disables both cess
    ''' inputs.
    ''' </summary>
    Private Sub chk_CessAsHeader_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chk_CessAsHeader.CheckedChanged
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
    ''' Ledger name row 1 pairs with Chk_LedgerNameAmt1. Checking this box clears that partner and
    ''' shows Cbo_LedgerName1 in place of the text box.
    ''' </summary>
    Private Sub Chk_LedgerName1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerName1.CheckedChanged
        If Chk_LedgerName1.Checked Then
            Chk_LedgerNameAmt1.Checked = False
            Txt_LedgerName1.Visible = False
            Cbo_LedgerName1.Visible = True
        Else
            Txt_LedgerName1.Visible = True
            Cbo_LedgerName1.Visible = False
        End If
    End Sub
End Class
