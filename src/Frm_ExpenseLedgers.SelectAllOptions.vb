' Handles the events of the expense ledger options form. Cancel closes the form and turns the host
' application's alerts and screen updating back on. Help and Quick Tip open help content. Four
' select-all boxes each set a fixed group of filter boxes to match their own state. Checking the
' display-fields radio button opens a modal field picker. The handlers share only the form's
' controls, and the Help and select-all handlers discard any exception.
Imports WinForms = System.Windows.Forms

Partial Public Class Frm_ExpenseLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The form is closed first, then both host settings are set True whatever their earlier values
    ''' were.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            ' The topic page is opened from the file named by TCAAT_gReHelpFile, and a failure to
            ' open it is ignored.
            WinForms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ExpenseLedgers.html")
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on Click, not CheckedChanged, so setting Checked in code on this box does not fire it.
    ''' Unchecking clears all eight opening and closing balance filters, including any the user
    ''' ticked one by one.
    ''' </summary>
    Private Sub Chk_OPCB_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_OPCB_SelectAll.Click
        Try
            If Me.Chk_OPCB_SelectAll.Checked Then
                Me.Chk_OpEqual.Checked = True
                Me.Chk_OpGreater.Checked = True
                Me.Chk_OPGr0.Checked = True
                Me.Chk_OPLT0.Checked = True
                Me.Chk_ClEqual.Checked = True
                Me.Chk_ClGreater.Checked = True
                Me.Chk_CPGr0.Checked = True
                Me.Chk_CPLT0.Checked = True
            Else
                Me.Chk_OpEqual.Checked = False
                Me.Chk_OpGreater.Checked = False
                Me.Chk_OPGr0.Checked = False
                Me.Chk_OPLT0.Checked = False
                Me.Chk_ClEqual.Checked = False
                Me.Chk_ClGreater.Checked = False
                Me.Chk_CPGr0.Checked = False
                Me.Chk_CPLT0.Checked = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the four equal and greater comparison boxes of the TYB and QB groups.
    ''' </summary>
    Private Sub Chk_TYQB_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_TYQB_SelectAll.Click
        Try
            If Me.Chk_TYQB_SelectAll.Checked Then
                Me.Chk_TYB_Equal.Checked = True
                Me.Chk_TYB_Greater.Checked = True
                Me.Chk_QB_Equal.Checked = True
                Me.Chk_QB_Greater.Checked = True
            Else
                Me.Chk_TYB_Equal.Checked = False
                Me.Chk_TYB_Greater.Checked = False
                Me.Chk_QB_Equal.Checked = False
                Me.Chk_QB_Greater.Checked = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the yes, no and both choices of the BW and CC groups.
    ''' </summary>
    Private Sub Chk_BWCC_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_BWCC_SelectAll.Click
        Try
            If Me.Chk_BWCC_SelectAll.Checked Then
                Me.Chk_BW_Yes.Checked = True
                Me.Chk_BW_No.Checked = True
                Me.Chk_BW_Both.Checked = True
                Me.Chk_CC_Yes.Checked = True
                Me.Chk_CC_No.Checked = True
                Me.Chk_CC_Both.Checked = True
            Else
                Me.Chk_BW_Yes.Checked = False
                Me.Chk_BW_No.Checked = False
                Me.Chk_BW_Both.Checked = False
                Me.Chk_CC_Yes.Checked = False
                Me.Chk_CC_No.Checked = False
                Me.Chk_CC_Both.Checked = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern for the TDS choices, and this group also includes the All Expense Ledgers box.
    ''' </summary>
    Private Sub Chk_TDSEAll_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_TDSEAll_SelectAll.Click
        Try
            If Me.Chk_TDSEAll_SelectAll.Checked Then
                Me.Chk_TDS_Yes.Checked = True
                Me.Chk_TDS_No.Checked = True
                Me.Chk_TDS_Both.Checked = True
                Me.Chk_AllExpenseLedgers.Checked = True
            Else
                Me.Chk_TDS_Yes.Checked = False
                Me.Chk_TDS_No.Checked = False
                Me.Chk_TDS_Both.Checked = False
                Me.Chk_AllExpenseLedgers.Checked = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' The tip form is shown modally and disposed only after it closes.
        Dim oFrm_TCAAT_TipOftheDay As New Frm_TCAAT_TipOftheDay
        oFrm_TCAAT_TipOftheDay.ShowDialog()
        oFrm_TCAAT_TipOftheDay.Dispose()
    End Sub

    Private Sub Rb_Display_Flds_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Display_Flds.CheckedChanged
        ' CheckedChanged fires on both checking and clearing, so this test opens the picker only
        ' when the button becomes checked.
        If Me.Rb_Display_Flds.Checked Then
            Dim oFrm_DisplayFields_ExpLedger As New Frm_DisplayFields_ExpLedger
            oFrm_DisplayFields_ExpLedger.ShowDialog()
            oFrm_DisplayFields_ExpLedger.Dispose()
        ElseIf Me.Rb_Default.Checked Then
        End If
    End Sub
End Class
