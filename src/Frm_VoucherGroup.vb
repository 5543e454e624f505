' A dialog inside an Office add-in where the user picks the balance, debit/credit, cash-flow and
' "over" criteria for a ledger-groups report, shown as checkboxes. The master select-all box sets
' every criterion box. Each section select-all box sets only the boxes in its own section. Loading
' the form resets shared state held in GlobalVariable1. Cancel closes the form and turns the host
' application's alerts and screen updating back on. Help opens a topic from a help file whose path
' is also kept in GlobalVariable1.
Partial Public Class Frm_VoucherGroup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In this class, only this handler sets DisplayAlerts and ScreenUpdating to True. Closing the
    ''' form any other way leaves both host flags as they were.
    ''' </summary>
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' Me.Close does not end the handler, so these two assignments still run after the form
        ' closes.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Frm_VoucherGroup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stores a shared tip string that other code can read while this dialog is in use.
        GlobalVariable1.QuickTip = "Ledger Groups"
        ' Empties the shared display-field list each time the form loads, so nothing chosen on an
        ' earlier opening carries over.
        GlobalVariable1.TCAAT_DisplayFldList.Clear()
    End Sub

    ''' <summary>
    ''' Copies the master box's new state onto every criterion box in all sections, plus
    ''' Chk_AllLedgerGroups. Setting Checked from code raises CheckedChanged, not Click. So the
    ''' section select-all handlers below never run from here. The section select-all boxes keep
    ''' whatever state they had, which means a section box can read unchecked while all its members
    ''' are checked.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.Click
        If Chk_SelectAll.Checked = True Then
            Chk_OpEqual.Checked = True
            Chk_OpGreater.Checked = True
            Chk_OPGr0.Checked = True
            Chk_OPLT0.Checked = True

            Chk_ClEqual.Checked = True
            Chk_ClGreater.Checked = True
            Chk_CPGr0.Checked = True
            Chk_CPLT0.Checked = True

            Chk_DOB_Equal.Checked = True
            Chk_DOB_Greater.Checked = True
            Chk_DCB_Equal.Checked = True
            Chk_DCB_Greater.Checked = True


            Chk_DR_Equal.Checked = True
            Chk_DR_Greater.Checked = True
            Chk_Cr_Equal.Checked = True
            Chk_Cr_Greater.Checked = True

            Chk_CrOpBal_Equal.Checked = True
            Chk_CrOpBal_Greater.Checked = True
            Chk_CrClsBal_Equal.Checked = True
            Chk_CrClsBal_Greater.Checked = True

            Chk_CashInflow_Equal.Checked = True
            Chk_CashInflow_greater.Checked = True
            Chk_CashOutflow_Equal.Checked = True
            Chk_CashOutflow_Gretaer.Checked = True

            Chk_Over_Equal.Checked = True
            Chk_Over_Greater.Checked = True
            ' Chk_AllLedgerGroups belongs to no section, so only the master select-all box changes
            ' it.
            Chk_AllLedgerGroups.Checked = True

        Else
            Chk_OpEqual.Checked = False
            Chk_OpGreater.Checked = False
            Chk_OPGr0.Checked = False
            Chk_OPLT0.Checked = False

            Chk_ClEqual.Checked = False
            Chk_ClGreater.Checked = False
            Chk_CPGr0.Checked = False
            Chk_CPLT0.Checked = False

            Chk_DOB_Equal.Checked = False
            Chk_DOB_Greater.Checked = False
            Chk_DCB_Equal.Checked = False
            Chk_DCB_Greater.Checked = False

            Chk_DR_Equal.Checked = False
            Chk_DR_Greater.Checked = False
            Chk_Cr_Equal.Checked = False
            Chk_Cr_Greater.Checked = False

            Chk_CrOpBal_Equal.Checked = False
            Chk_CrOpBal_Greater.Checked = False
            Chk_CrClsBal_Equal.Checked = False
            Chk_CrClsBal_Greater.Checked = False

            Chk_CashInflow_Equal.Checked = False
            Chk_CashInflow_greater.Checked = False
            Chk_CashOutflow_Equal.Checked = False
            Chk_CashOutflow_Gretaer.Checked = False

            Chk_Over_Equal.Checked = False
            Chk_Over_Greater.Checked = False
            Chk_AllLedgerGroups.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Covers the opening and closing balance groups: four boxes each, eight in total. For example,
    ''' unchecking this box clears all eight and leaves the debit/credit, cash-flow and "over" boxes
    ''' untouched.
    ''' </summary>
    Private Sub Chk_OPCB_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_OPCB_SelectAll.Click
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
    ''' Sets the four debit opening and closing balance boxes to match this box's new state.
    ''' </summary>
    Private Sub Chk_DRCROCB_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_DRCROCB_SelectAll.Click
        If Chk_DRCROCB_SelectAll.Checked = True Then
            Chk_DOB_Equal.Checked = True
            Chk_DOB_Greater.Checked = True
            Chk_DCB_Equal.Checked = True
            Chk_DCB_Greater.Checked = True
        Else
            Chk_DOB_Equal.Checked = False
            Chk_DOB_Greater.Checked = False
            Chk_DCB_Equal.Checked = False
            Chk_DCB_Greater.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the debit-total and credit-total equal/greater boxes to match; no other section is
    ''' touched.
    ''' </summary>
    Private Sub Chk_DrCRTotal_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_DrCRTotal_SelectAll.Click
        If Chk_DrCRTotal_SelectAll.Checked = True Then
            Chk_DR_Equal.Checked = True
            Chk_DR_Greater.Checked = True
            Chk_Cr_Equal.Checked = True
            Chk_Cr_Greater.Checked = True
        Else
            Chk_DR_Equal.Checked = False
            Chk_DR_Greater.Checked = False
            Chk_Cr_Equal.Checked = False
            Chk_Cr_Greater.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Sets the four credit opening and closing balance boxes to match this box's state.
    ''' </summary>
    Private Sub Chk_CrOPCb_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_CrOPCb_SelectAll.Click
        If Chk_CrOPCb_SelectAll.Checked = True Then
            Chk_CrOpBal_Equal.Checked = True
            Chk_CrOpBal_Greater.Checked = True
            Chk_CrClsBal_Equal.Checked = True
            Chk_CrClsBal_Greater.Checked = True

        Else
            Chk_CrOpBal_Equal.Checked = False
            Chk_CrOpBal_Greater.Checked = False
            Chk_CrClsBal_Equal.Checked = False
            Chk_CrClsBal_Greater.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Sets the cash inflow and outflow equal/greater boxes to match this box's state.
    ''' </summary>
    Private Sub Chk_ChInOut_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_ChInOut_SelectAll.Click
        If Chk_ChInOut_SelectAll.Checked = True Then
            Chk_CashInflow_Equal.Checked = True
            Chk_CashInflow_greater.Checked = True
            Chk_CashOutflow_Equal.Checked = True
            Chk_CashOutflow_Gretaer.Checked = True

        Else
            Chk_CashInflow_Equal.Checked = False
            Chk_CashInflow_greater.Checked = False
            Chk_CashOutflow_Equal.Checked = False
            Chk_CashOutflow_Gretaer.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' The smallest section, with only two boxes. Both follow this box's state.
    ''' </summary>
    Private Sub Chk_Over_SelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Over_SelectAll.Click
        If Chk_Over_SelectAll.Checked = True Then
            Chk_Over_Equal.Checked = True
            Chk_Over_Greater.Checked = True

        Else
            Chk_Over_Equal.Checked = False
            Chk_Over_Greater.Checked = False

        End If
    End Sub

    Private Sub Btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help.Click
        Try
            ' Opens the LedgerGroups.html topic inside the help file named by TCAAT_gReHelpFile.
            ' Any exception from ShowHelp is caught and ignored, so the dialog stays open and the
            ' user sees no message.
            Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "LedgerGroups.html")
        Catch ex As Exception

        End Try
    End Sub

End Class
