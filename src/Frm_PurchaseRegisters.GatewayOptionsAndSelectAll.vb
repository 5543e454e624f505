' Switches the form between a Tally-gateway layout and a custom-column layout, and lets one check
' box set or clear the whole set of column check boxes. Choosing the gateway option hides and
' disables the custom-column group box. Choosing the custom option first calls the two
' financial-year routines and then shows and enables that box. The select-all handler reads the
' row-wise and column-wise radio buttons when it runs, so which item-level columns it sets depends
' on the layout chosen at that moment.
Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Friend WithEvents Grp_Custom_Col As Windows.Forms.GroupBox
    Friend WithEvents Rb_TallyGateway As Windows.Forms.RadioButton
    Friend WithEvents Rb_Custom As Windows.Forms.RadioButton
    Friend WithEvents Chk_SelectAll As Windows.Forms.CheckBox
    Friend WithEvents Chk_GSTIN_UIN As Windows.Forms.CheckBox
    Friend WithEvents Chk_Add_Cost As Windows.Forms.CheckBox
    Friend WithEvents Chk_PartyAddr As Windows.Forms.CheckBox
    Friend WithEvents Chk_VoucherType As Windows.Forms.CheckBox
    Friend WithEvents Chk_VoucherNumber As Windows.Forms.CheckBox
    Friend WithEvents Chk_SupInvNo As Windows.Forms.CheckBox
    Friend WithEvents Chk_SupplierName As Windows.Forms.CheckBox
    Friend WithEvents Chk_PAN As Windows.Forms.CheckBox
    Friend WithEvents Chk_VoucherNarration As Windows.Forms.CheckBox
    Friend WithEvents Chk_OrderDetails As Windows.Forms.CheckBox
    Friend WithEvents Chk_Receipt_DispatchDetails As Windows.Forms.CheckBox
    Friend WithEvents Chk_Import_ExportDetails As Windows.Forms.CheckBox
    Friend WithEvents Chk_QuantityDetails As Windows.Forms.CheckBox
    Friend WithEvents Chk_RateDetails As Windows.Forms.CheckBox
    Friend WithEvents Chk_ItemValue As Windows.Forms.CheckBox
    Friend WithEvents Rb_ColumnWise As Windows.Forms.RadioButton
    Friend WithEvents Rb_RowWise As Windows.Forms.RadioButton

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs)
        ' The branch runs only when the button ends up checked; an uncheck leaves the group box as
        ' it is.
        If Rb_TallyGateway.Checked = True Then
            Grp_Custom_Col.Visible = False
            Grp_Custom_Col.Enabled = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_Custom.Checked = True Then
            ' Both year routines run before the group is shown, and they run again on every switch
            ' to the custom option.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_Custom_Col.Visible = True
            Grp_Custom_Col.Enabled = True
        End If
    End Sub

    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs)
        ' Acts on the box's state after the click: checked sets the column boxes, unchecked clears
        ' them.
        If Chk_SelectAll.Checked = True Then
            Chk_PartyAddr.Checked = True
            Chk_VoucherType.Checked = True
            Chk_VoucherNumber.Checked = True
            Chk_SupInvNo.Checked = True
            Chk_SupplierName.Checked = True
            Chk_PAN.Checked = True
            Chk_VoucherNarration.Checked = True
            Chk_OrderDetails.Checked = True
            Chk_Receipt_DispatchDetails.Checked = True
            Chk_Import_ExportDetails.Checked = True

            ' Additional cost and GSTIN/UIN are set whichever layout is chosen.
            Chk_Add_Cost.Checked = True
            Chk_GSTIN_UIN.Checked = True

            ' Quantity, rate and item value are cleared for row-wise output and set for
            ' column-wise output. If neither radio button is checked, they keep whatever state
            ' they had.
            If Rb_RowWise.Checked = True Then
                Chk_QuantityDetails.Checked = False
                Chk_RateDetails.Checked = False
                Chk_ItemValue.Checked = False
            ElseIf Rb_ColumnWise.Checked = True Then
                Chk_QuantityDetails.Checked = True
                Chk_RateDetails.Checked = True
                Chk_ItemValue.Checked = True
            End If

        Else
            ' The clear branch ignores the layout radios and unchecks all fifteen boxes, including
            ' quantity, rate and item value.
            Chk_PartyAddr.Checked = False
            Chk_VoucherType.Checked = False
            Chk_VoucherNumber.Checked = False
            Chk_SupInvNo.Checked = False
            Chk_SupplierName.Checked = False
            Chk_PAN.Checked = False
            Chk_VoucherNarration.Checked = False
            Chk_OrderDetails.Checked = False
            Chk_Receipt_DispatchDetails.Checked = False
            Chk_Import_ExportDetails.Checked = False

            Chk_QuantityDetails.Checked = False
            Chk_RateDetails.Checked = False
            Chk_ItemValue.Checked = False
            Chk_Add_Cost.Checked = False
            Chk_GSTIN_UIN.Checked = False

        End If
    End Sub
End Class
