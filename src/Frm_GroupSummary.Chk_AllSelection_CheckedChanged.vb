' Drives a select-all checkbox on this form: toggling Chk_AllSelection copies its new state onto
' thirty option boxes, the Equal, Greater and All choices for each of ten groups from TYB through
' CCB.
Partial Public Class Frm_GroupSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs whenever the master box flips, whether by a click or by code, and never reads the
    ''' thirty boxes back, so their state is only pushed one way from the master.
    ''' </summary>
    Private Sub Chk_AllSelection_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AllSelection.CheckedChanged
        ' Setting Checked raises a box's own CheckedChanged only when its value actually changes,
        ' so boxes already in the target state stay quiet.
        If Chk_AllSelection.Checked = True Then
            Chk_TYB_Equal.Checked = True
            Chk_TYB_Greater.Checked = True
            Chk_TYB_All.Checked = True
            Chk_PYB_Equal.Checked = True
            Chk_PYB_Greater.Checked = True
            Chk_PYB_All.Checked = True
            Chk_Op_Equal.Checked = True
            Chk_Op_Greater.Checked = True
            Chk_Op_All.Checked = True
            Chk_Cb_Equal.Checked = True
            Chk_Cb_Greater.Checked = True
            Chk_Cb_All.Checked = True
            Chk_DT_Equal.Checked = True
            Chk_DT_Greater.Checked = True
            Chk_DT_All.Checked = True
            Chk_CT_Equal.Checked = True
            Chk_CT_Greater.Checked = True
            Chk_CT_All.Checked = True
            Chk_DOB_Equal.Checked = True
            Chk_DOB_Greater.Checked = True
            Chk_DOB_All.Checked = True
            Chk_DCB_Equal.Checked = True
            Chk_DCB_Greater.Checked = True
            Chk_DCB_All.Checked = True
            Chk_COB_Equal.Checked = True
            Chk_COB_Greater.Checked = True
            Chk_COB_All.Checked = True
            Chk_CCB_Equal.Checked = True
            Chk_CCB_Greater.Checked = True
            Chk_CCB_All.Checked = True
        Else
            ' Clearing wipes any partial selection: if only Chk_DT_Greater was checked before the
            ' master was checked and then unchecked, nothing remains checked.
            Chk_TYB_Equal.Checked = False
            Chk_TYB_Greater.Checked = False
            Chk_TYB_All.Checked = False
            Chk_PYB_Equal.Checked = False
            Chk_PYB_Greater.Checked = False
            Chk_PYB_All.Checked = False
            Chk_Op_Equal.Checked = False
            Chk_Op_Greater.Checked = False
            Chk_Op_All.Checked = False
            Chk_Cb_Equal.Checked = False
            Chk_Cb_Greater.Checked = False
            Chk_Cb_All.Checked = False
            Chk_DT_Equal.Checked = False
            Chk_DT_Greater.Checked = False
            Chk_DT_All.Checked = False
            Chk_CT_Equal.Checked = False
            Chk_CT_Greater.Checked = False
            Chk_CT_All.Checked = False
            Chk_DOB_Equal.Checked = False
            Chk_DOB_Greater.Checked = False
            Chk_DOB_All.Checked = False
            Chk_DCB_Equal.Checked = False
            Chk_DCB_Greater.Checked = False
            Chk_DCB_All.Checked = False
            Chk_COB_Equal.Checked = False
            Chk_COB_Greater.Checked = False
            Chk_COB_All.Checked = False
            Chk_CCB_Equal.Checked = False
            Chk_CCB_Greater.Checked = False
            Chk_CCB_All.Checked = False
        End If
    End Sub
End Class
