' Form code for the revenue ledgers dialog that handles cancelling, opening help, and keeping
' groups of filter checkboxes in step with their select-all boxes. Cancel closes the form and
' turns the host application's alerts and screen updating back on. Help opens a topic in an
' external help file. One master select-all box and four group select-all boxes each copy their
' own checked state onto a fixed set of filter checkboxes. The master's set is the union of the
' four groups' sets plus Chk_AllLedgers. The handlers use Click, which WinForms raises for user
' clicks but not when Checked is assigned in code, so these assignments never trigger one another.
Partial Public Class Frm_RevenueLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closes the dialog, then restores the host workbook application's alert and screen-refresh
    ''' settings.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These lines still run after Close, because Close does not end the current handler, so
        ' the two settings are restored even though the form is already closing.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Opens the "RevenueLedgers.html" topic from the help file path held in GlobalVariable1.
    ''' </summary>
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' Any exception, such as a missing or unreadable help file, is caught and ignored, so
            ' the dialog stays open with no message.
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "RevenueLedgers.html")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the master box's state onto all twenty filter checkboxes and Chk_AllLedgers. The four
    ''' group select-all boxes are left unchanged, so after unticking the master a group box can
    ''' still show ticked.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            Chk_OpEqual.Checked = True
            Chk_OpGreater.Checked = True
            Chk_OPGr0.Checked = True
            Chk_OPLT0.Checked = True

            Chk_ClEqual.Checked = True
            Chk_ClGreater.Checked = True
            Chk_CPGr0.Checked = True
            Chk_CPLT0.Checked = True

            Chk_OAV_Equal.Checked = True
            Chk_OAV_Greater.Checked = True
            Chk_CrL_Equal.Checked = True
            Chk_CrL_Greater.Checked = True

            Chk_CIF_Equal.Checked = True
            Chk_CIF_Greater.Checked = True
            Chk_COF_Equal.Checked = True
            Chk_COF_Greater.Checked = True

            Chk_TYB_Equal.Checked = True
            Chk_TYB_Greater.Checked = True
            Chk_PYB_Equal.Checked = True
            Chk_PYB_Greater.Checked = True
            Chk_AllLedgers.Checked = True
        Else
            Chk_OpEqual.Checked = False
            Chk_OpGreater.Checked = False
            Chk_OPGr0.Checked = False
            Chk_OPLT0.Checked = False

            Chk_ClEqual.Checked = False
            Chk_ClGreater.Checked = False
            Chk_CPGr0.Checked = False
            Chk_CPLT0.Checked = False

            Chk_OAV_Equal.Checked = False
            Chk_OAV_Greater.Checked = False
            Chk_CrL_Equal.Checked = False
            Chk_CrL_Greater.Checked = False

            Chk_CIF_Equal.Checked = False
            Chk_CIF_Greater.Checked = False
            Chk_COF_Equal.Checked = False
            Chk_COF_Greater.Checked = False

            Chk_TYB_Equal.Checked = False
            Chk_TYB_Greater.Checked = False
            Chk_PYB_Equal.Checked = False
            Chk_PYB_Greater.Checked = False
            Chk_AllLedgers.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Copies this box's state onto the eight Op/Cl equal, greater and sign checkboxes.
    ''' </summary>
    Private Sub Chk_OPCB_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_OPCB_SelectAll.Click
        If Chk_OPCB_SelectAll.Checked = True Then
            Chk_OpEqual.Checked = True
            Chk_OpGreater.Checked = True
            Chk_OPGr0.Checked = True
            Chk_OPLT0.Checked = True

            Chk_ClEqual.Checked = True
            Chk_ClGreater.Checked = True
            Chk_CPGr0.Checked = True
            Chk_CPLT0.Checked = True
        Else
            Chk_OpEqual.Checked = False
            Chk_OpGreater.Checked = False
            Chk_OPGr0.Checked = False
            Chk_OPLT0.Checked = False

            Chk_ClEqual.Checked = False
            Chk_ClGreater.Checked = False
            Chk_CPGr0.Checked = False
            Chk_CPLT0.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Copies this box's state onto the two OAV and two CrL checkboxes.
    ''' </summary>
    Private Sub Chk_OAVCr_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_OAVCr_SelectAll.Click
        If Chk_OAVCr_SelectAll.Checked = True Then
            Chk_OAV_Equal.Checked = True
            Chk_OAV_Greater.Checked = True
            Chk_CrL_Equal.Checked = True
            Chk_CrL_Greater.Checked = True
        Else
            Chk_OAV_Equal.Checked = False
            Chk_OAV_Greater.Checked = False
            Chk_CrL_Equal.Checked = False
            Chk_CrL_Greater.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Copies this box's state onto the two CIF and two COF checkboxes.
    ''' </summary>
    Private Sub Chk_ChINChOut_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_ChINChOut_SelectAll.Click
        If Chk_ChINChOut_SelectAll.Checked = True Then
            Chk_CIF_Equal.Checked = True
            Chk_CIF_Greater.Checked = True
            Chk_COF_Equal.Checked = True
            Chk_COF_Greater.Checked = True
        Else
            Chk_CIF_Equal.Checked = False
            Chk_CIF_Greater.Checked = False
            Chk_COF_Equal.Checked = False
            Chk_COF_Greater.Checked = False
        End If
    End Sub


    ''' <summary>
    ''' Copies this box's state onto the two TYB and two PYB checkboxes.
    ''' </summary>
    Private Sub Chk_TYBPYB_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_TYBPYB_SelectAll.Click
        If Chk_TYBPYB_SelectAll.Checked = True Then
            Chk_TYB_Equal.Checked = True
            Chk_TYB_Greater.Checked = True
            Chk_PYB_Equal.Checked = True
            Chk_PYB_Greater.Checked = True
        Else
            Chk_TYB_Equal.Checked = False
            Chk_TYB_Greater.Checked = False
            Chk_PYB_Equal.Checked = False
            Chk_PYB_Greater.Checked = False
        End If
    End Sub

End Class
