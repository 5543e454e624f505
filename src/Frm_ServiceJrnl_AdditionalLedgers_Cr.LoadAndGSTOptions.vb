' Sets up a form for choosing extra credit ledgers and GST options. On load it clears earlier
' values and loads column details. When ConnectTally_Status is "Yes", it hides the option and
' header checkboxes. If CheckIfTallyOpen then leaves TallyNtOpen other than "Yes", it fills the
' ledger lists and shows combo boxes in place of text boxes. The CheckedChanged handlers work in
' pairs. An option checkbox switches one ledger between its combo box and its text box. Its header
' partner disables both inputs. Each handler unchecks its partner, so the partner's handler also
' runs.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Management

Partial Public Class Frm_ServiceJrnl_AdditionalLedgers_Cr
    Inherits System.Windows.Forms.Form

    Private Sub Frm_ServiceJrnl_AdditionalLedgers_Cr_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Any exception from these two calls is discarded, so the visibility setup and the
            ' btnAddCr reset below still run.
            ClearAdditionalLedgerValues()
            loadcolumndetails()

        Catch ex As Exception

        End Try

        ' The comparison is an exact, case-sensitive string match. All twenty option and header
        ' checkboxes are hidden in this branch, so the paired handlers below cannot be triggered
        ' from the UI here.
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

            ' TallyCheck is True unless TallyNtOpen reads "Yes" after CheckIfTallyOpen returns.
            Dim TallyCheck As Boolean
            Try

                CheckIfTallyOpen()
                If TallyNtOpen = "Yes" Then
                    TallyCheck = False
                Else
                    TallyCheck = True
                End If
                If TallyCheck = True Then
                    ' The ledger lists are loaded before the combo boxes are shown. If
                    ' GetSalesLedgers throws, none of the combos below become visible, and control
                    ' goes straight to the Catch.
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
                ' On failure, screen updating of the host application is switched back on, and
                ' loading carries on.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

        End If
        Try
            ' btnAddCr is reset on every load, whether or not the branch above ran.
            btnAddCr = False

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Checking shows the combo box and hides the text box. Unchecking does the reverse. Clearing
    ''' chk_GSTSalesasHeader fires its handler only if it was checked, and that handler's Else
    ''' branch re-enables both inputs.
    ''' </summary>
    Private Sub chk_GSTSalesOPtion_CheckedChanged(sender As Object, e As EventArgs) Handles chk_GSTSalesOPtion.CheckedChanged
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
    ''' Checking the header first clears chk_GSTSalesOPtion. That handler's Else branch swaps to the
    ''' text box, then both inputs are disabled. So the result is a disabled text box. Unchecking
    ''' only re-enables the inputs and leaves visibility unchanged.
    ''' </summary>
    Private Sub chk_GSTSalesasHeader_CheckedChanged(sender As Object, e As EventArgs) Handles chk_GSTSalesasHeader.CheckedChanged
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
    ''' Same pairing for IGST: the option picks combo over text box, and chk_IGSTAsLedger is cleared
    ''' so the inputs are re-enabled.
    ''' </summary>
    Private Sub chk_IGSTOPtion_CheckedChanged(sender As Object, e As EventArgs) Handles chk_IGSTOPtion.CheckedChanged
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
    ''' Checking disables both IGST inputs after clearing chk_IGSTOPtion, which leaves the text box
    ''' visible.
    ''' </summary>
    Private Sub chk_IGSTAsLedger_CheckedChanged(sender As Object, e As EventArgs) Handles chk_IGSTAsLedger.CheckedChanged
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
    ''' CGST follows the same scheme, with chk_CGSTasHeader as the partner.
    ''' </summary>
    Private Sub chk_CGSTOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CGSTOption.CheckedChanged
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
    ''' Disabling comes after the partner is cleared, so the inputs stay disabled even though the
    ''' partner's handler changed their visibility.
    ''' </summary>
    Private Sub chk_CGSTasHeader_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CGSTasHeader.CheckedChanged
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
    ''' SGST pairing, with chk_SGSTAsLedger as the partner.
    ''' </summary>
    Private Sub chk_SGSTOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SGSTOption.CheckedChanged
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
    ''' Clearing chk_SGSTOption first leaves the SGST text box showing before both inputs are
    ''' disabled.
    ''' </summary>
    Private Sub chk_SGSTAsLedger_CheckedChanged(sender As Object, e As EventArgs) Handles chk_SGSTAsLedger.CheckedChanged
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
    ''' The discount option's partner is chk_discountAsHeader.
    ''' </summary>
    Private Sub chk_discountOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_discountOption.CheckedChanged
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
    ''' Despite its name, this handler is wired to chk_discountAsHeader.CheckedChanged.
    ''' </summary>
    Private Sub chk_discountAsLedger_CheckedChanged(sender As Object, e As EventArgs) Handles chk_discountAsHeader.CheckedChanged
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
    ''' chk_OthersOption drives the cess ledger controls, and its partner is chk_CessAsHeader.
    ''' </summary>
    Private Sub chk_OthersOption_CheckedChanged(sender As Object, e As EventArgs) Handles chk_OthersOption.CheckedChanged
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
    ''' Checking clears chk_OthersOption, which shows the cess text box, then disables both cess
    ''' inputs.
    ''' </summary>
    Private Sub chk_CessAsHeader_CheckedChanged(sender As Object, e As EventArgs) Handles chk_CessAsHeader.CheckedChanged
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
    ''' Ledger 1 is paired with Chk_LedgerNameAmt1. Checking shows Cbo_LedgerName1, and unchecking
    ''' shows Txt_LedgerName1.
    ''' </summary>
    Private Sub Chk_LedgerName1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LedgerName1.CheckedChanged
        If Chk_LedgerName1.Checked = True Then
            Chk_LedgerNameAmt1.Checked = False
            Txt_LedgerName1.Visible = False
            Cbo_LedgerName1.Visible = True

        Else
            Txt_LedgerName1.Visible = True
            Cbo_LedgerName1.Visible = False

        End If
    End Sub
End Class
