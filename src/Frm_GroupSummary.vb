' Defines a dialog form, hosted by an add-in, whose logic manages checkbox selections and
' cancellation. Five master checkboxes each set a fixed group of six option checkboxes (Equal,
' Greater and All variants for two prefixes) to the master's own state. The Cancel button closes
' the form and switches the host application's alerts and screen updating back on.
Partial Public Class Frm_GroupSummary
    Inherits System.Windows.Forms.Form

    Private Sub Frm_GroupSummary_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click

    End Sub

    ''' <summary>
    ''' Closes the form, then sets both application flags to True unconditionally, so alerts and
    ''' redrawing are on afterwards whatever state they had before the dialog opened.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Runs on Click, when Checked already holds the new state, and copies that state to the TYB
    ''' and PYB boxes: ticking the master ticks all six, unticking it clears all six. Nothing here
    ''' updates the master when a child is changed on its own, so the master and its children can
    ''' disagree.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            Chk_TYB_Equal.Checked = True
            Chk_TYB_Greater.Checked = True
            Chk_TYB_All.Checked = True
            Chk_PYB_Equal.Checked = True
            Chk_PYB_Greater.Checked = True
            Chk_PYB_All.Checked = True
        Else
            Chk_TYB_Equal.Checked = False
            Chk_TYB_Greater.Checked = False
            Chk_TYB_All.Checked = False
            Chk_PYB_Equal.Checked = False
            Chk_PYB_Greater.Checked = False
            Chk_PYB_All.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the first master box, applied to the Op and Cb groups.
    ''' </summary>
    Private Sub Chk_SelectAll1_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll1.Click
        If Chk_SelectAll1.Checked = True Then
            Chk_Op_Equal.Checked = True
            Chk_Op_Greater.Checked = True
            Chk_Op_All.Checked = True
            Chk_Cb_Equal.Checked = True
            Chk_Cb_Greater.Checked = True
            Chk_Cb_All.Checked = True
        Else
            Chk_Op_Equal.Checked = False
            Chk_Op_Greater.Checked = False
            Chk_Op_All.Checked = False
            Chk_Cb_Equal.Checked = False
            Chk_Cb_Greater.Checked = False
            Chk_Cb_All.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, applied to the DT and CT groups.
    ''' </summary>
    Private Sub Chk_SelectAll2_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll2.Click
        If Chk_SelectAll2.Checked = True Then
            Chk_DT_Equal.Checked = True
            Chk_DT_Greater.Checked = True
            Chk_DT_All.Checked = True
            Chk_CT_Equal.Checked = True
            Chk_CT_Greater.Checked = True
            Chk_CT_All.Checked = True
        Else
            Chk_DT_Equal.Checked = False
            Chk_DT_Greater.Checked = False
            Chk_DT_All.Checked = False
            Chk_CT_Equal.Checked = False
            Chk_CT_Greater.Checked = False
            Chk_CT_All.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, applied to the DOB and DCB groups.
    ''' </summary>
    Private Sub Chk_SelectAll3_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll3.Click
        If Chk_SelectAll3.Checked = True Then
            Chk_DOB_Equal.Checked = True
            Chk_DOB_Greater.Checked = True
            Chk_DOB_All.Checked = True
            Chk_DCB_Equal.Checked = True
            Chk_DCB_Greater.Checked = True
            Chk_DCB_All.Checked = True
        Else
            Chk_DOB_Equal.Checked = False
            Chk_DOB_Greater.Checked = False
            Chk_DOB_All.Checked = False
            Chk_DCB_Equal.Checked = False
            Chk_DCB_Greater.Checked = False
            Chk_DCB_All.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern, applied to the COB and CCB groups; each master box controls only its own six
    ''' children and never another group's.
    ''' </summary>
    Private Sub Chk_SelectAll4_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll4.Click
        If Chk_SelectAll4.Checked = True Then
            Chk_COB_Equal.Checked = True
            Chk_COB_Greater.Checked = True
            Chk_COB_All.Checked = True
            Chk_CCB_Equal.Checked = True
            Chk_CCB_Greater.Checked = True
            Chk_CCB_All.Checked = True
        Else
            Chk_COB_Equal.Checked = False
            Chk_COB_Greater.Checked = False
            Chk_COB_All.Checked = False
            Chk_CCB_Equal.Checked = False
            Chk_CCB_Greater.Checked = False
            Chk_CCB_All.Checked = False
        End If
    End Sub
End Class
