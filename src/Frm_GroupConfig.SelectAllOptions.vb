' Drives bulk checking on the group configuration form. A master box sets or clears all ten Yes/No
' pairs plus Chk_AllGroupConfig, and five group boxes each set or clear two of those pairs. Each
' handler changes only the boxes it lists, so the master never moves the group boxes and a group
' box never moves the master, and their shown state can differ from the pairs. Checking marks both
' Yes and No of a pair, and unchecking clears both, dropping any individual picks. The cancel
' handler closes the form and turns host alerts and screen redraw back on.
Partial Public Class Frm_GroupConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Close runs first and the handler then keeps going, so both host settings are set back to
    ''' True while the form is already closing.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click

        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged

        ' Assigning Checked raises CheckedChanged on a target box only when its value really
        ' changes, so a box already in the requested state fires nothing.
        If Chk_SelectAll.Checked = True Then

            Chk_IBWO_Yes.Checked = True
            Chk_IBWO_No.Checked = True

            Chk_HBW_Yes.Checked = True
            Chk_HBW_No.Checked = True

            Chk_ICCO_Yes.Checked = True
            Chk_ICCO_No.Checked = True

            Chk_HCC_Yes.Checked = True
            Chk_HCC_No.Checked = True

            Chk_ISL_Yes.Checked = True
            Chk_ISL_No.Checked = True

            Chk_IReser_Yes.Checked = True
            Chk_IReser_No.Checked = True

            Chk_IR_Yes.Checked = True
            Chk_IR_No.Checked = True

            Chk_AGP_Yes.Checked = True
            Chk_AGP_No.Checked = True

            Chk_IDP_Yes.Checked = True
            Chk_IDP_No.Checked = True

            Chk_TNB_Yes.Checked = True
            Chk_TNB_No.Checked = True

            ' Chk_AllGroupConfig follows the master but the five group select-all boxes do not;
            ' after checking here, Chk_IHBW_SelectAll can still show unchecked.
            Chk_AllGroupConfig.Checked = True

        Else


            Chk_IBWO_Yes.Checked = False
            Chk_IBWO_No.Checked = False

            Chk_HBW_Yes.Checked = False
            Chk_HBW_No.Checked = False

            Chk_ICCO_Yes.Checked = False
            Chk_ICCO_No.Checked = False

            Chk_HCC_Yes.Checked = False
            Chk_HCC_No.Checked = False

            Chk_ISL_Yes.Checked = False
            Chk_ISL_No.Checked = False

            Chk_IReser_Yes.Checked = False
            Chk_IReser_No.Checked = False

            Chk_IR_Yes.Checked = False
            Chk_IR_No.Checked = False

            Chk_AGP_Yes.Checked = False
            Chk_AGP_No.Checked = False

            Chk_IDP_Yes.Checked = False
            Chk_IDP_No.Checked = False

            Chk_TNB_Yes.Checked = False
            Chk_TNB_No.Checked = False

            Chk_AllGroupConfig.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Covers the IBWO and HBW pairs; unchecking clears all four boxes even while Chk_SelectAll
    ''' stays checked, since that box is not updated here.
    ''' </summary>
    Private Sub Chk_IHBW_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IHBW_SelectAll.CheckedChanged

        If Chk_IHBW_SelectAll.Checked = True Then

            Chk_IBWO_Yes.Checked = True
            Chk_IBWO_No.Checked = True

            Chk_HBW_Yes.Checked = True
            Chk_HBW_No.Checked = True

        Else

            Chk_IBWO_Yes.Checked = False
            Chk_IBWO_No.Checked = False

            Chk_HBW_Yes.Checked = False
            Chk_HBW_No.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the ICCO and HCC pairs.
    ''' </summary>
    Private Sub Chk_IHCC_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IHCC_SelectAll.CheckedChanged

        If Chk_IHCC_SelectAll.Checked = True Then

            Chk_ICCO_Yes.Checked = True
            Chk_ICCO_No.Checked = True

            Chk_HCC_Yes.Checked = True
            Chk_HCC_No.Checked = True

        Else

            Chk_ICCO_Yes.Checked = False
            Chk_ICCO_No.Checked = False

            Chk_HCC_Yes.Checked = False
            Chk_HCC_No.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the ISL and IReser pairs.
    ''' </summary>
    Private Sub Chk_ISLR_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_ISLR_SelectAll.CheckedChanged

        If Chk_ISLR_SelectAll.Checked = True Then

            Chk_ISL_Yes.Checked = True
            Chk_ISL_No.Checked = True

            Chk_IReser_Yes.Checked = True
            Chk_IReser_No.Checked = True

        Else

            Chk_ISL_Yes.Checked = False
            Chk_ISL_No.Checked = False

            Chk_IReser_Yes.Checked = False
            Chk_IReser_No.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the IR and AGP pairs.
    ''' </summary>
    Private Sub Chk_IRAGP_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IRAGP_SelectAll.CheckedChanged

        If Chk_IRAGP_SelectAll.Checked = True Then

            Chk_IR_Yes.Checked = True
            Chk_IR_No.Checked = True

            Chk_AGP_Yes.Checked = True
            Chk_AGP_No.Checked = True

        Else

            Chk_IR_Yes.Checked = False
            Chk_IR_No.Checked = False

            Chk_AGP_Yes.Checked = False
            Chk_AGP_No.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the IDP and TNB pairs, the last two of the ten.
    ''' </summary>
    Private Sub Chk_IDPTNB_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_IDPTNB_SelectAll.CheckedChanged

        If Chk_IDPTNB_SelectAll.Checked = True Then

            Chk_IDP_Yes.Checked = True
            Chk_IDP_No.Checked = True

            Chk_TNB_Yes.Checked = True
            Chk_TNB_No.Checked = True

        Else

            Chk_IDP_Yes.Checked = False
            Chk_IDP_No.Checked = False

            Chk_TNB_Yes.Checked = False
            Chk_TNB_No.Checked = False

        End If

    End Sub

End Class
