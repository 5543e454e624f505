' Shows or hides the Grp_OBCB_BT group box from the state of two checkboxes on the form.
Imports System.Data.SqlClient
Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    Private Sub Chk_OldOBCB_BT_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_OldOBCB_BT.CheckedChanged
        If Chk_OldOBCB_BT.Checked = True Then
            Grp_OBCB_BT.Visible = True
        ElseIf Chk_OldOBCB_BT.Checked = False Then
            Grp_OBCB_BT.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Runs on Click, so setting Chk_OBCB_BT.Checked from code does not reach this handler.
    ''' </summary>
    Private Sub Chk_OBCB_BT_Click(sender As Object, e As EventArgs) Handles Chk_OBCB_BT.Click
        If Chk_OBCB_BT.Checked = True Then
            Grp_OBCB_BT.Visible = True
        Else
            ' Unchecking hides the group only while Chk_BBOBCB is also unchecked, so either box
            ' checked keeps it visible.
            If Chk_BBOBCB.Checked = False Then
                Grp_OBCB_BT.Visible = False
            End If
        End If

    End Sub


End Class
