' Drives a form's filter checkboxes and, when the form loads, prepares state shared through
' GlobalVariable1. The checkboxes come in eight Yes/No/All groups. Each of the four numbered
' select-all boxes covers two of those groups, and Chk_SelectAll covers all eight. The handlers
' only copy a select-all box's state onto its target boxes and never read those boxes back. Load
' writes GlobalVariable1.QuickTip and rebuilds GlobalVariable1.SelectedFieldsToDisplay, so any
' code that reads them after Load sees this form's values.
Partial Public Class Frm_GSTRelatedLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies this box's state onto all six PG and GT boxes, Yes, No and All alike. Unchecking
    ''' therefore also clears boxes the user ticked one by one. WinForms raises CheckedChanged only
    ''' on boxes whose value actually changes, so any handlers on those boxes run once per changed
    ''' box.
    ''' </summary>
    Private Sub Chk_SelectAll1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll1.CheckedChanged

        If Chk_SelectAll1.Checked = True Then
            Chk_PG_Yes.Checked = True
            Chk_PG_No.Checked = True
            Chk_PG_All.Checked = True

            Chk_GT_Yes.Checked = True
            Chk_GT_No.Checked = True
            Chk_GT_All.Checked = True


        Else
            Chk_PG_Yes.Checked = False
            Chk_PG_No.Checked = False
            Chk_PG_All.Checked = False

            Chk_GT_Yes.Checked = False
            Chk_GT_No.Checked = False
            Chk_GT_All.Checked = False

        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern as Chk_SelectAll1, but for the S and PGSTIN groups.
    ''' </summary>
    Private Sub Chk_SelectAll2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll2.CheckedChanged
        If Chk_SelectAll2.Checked = True Then
            Chk_S_Yes.Checked = True
            Chk_S_No.Checked = True
            Chk_S_All.Checked = True

            Chk_PGSTIN_Yes.Checked = True
            Chk_PGSTIN_No.Checked = True
            Chk_PGSTIN_All.Checked = True

        Else
            Chk_S_Yes.Checked = False
            Chk_S_No.Checked = False
            Chk_S_All.Checked = False

            Chk_PGSTIN_Yes.Checked = False
            Chk_PGSTIN_No.Checked = False
            Chk_PGSTIN_All.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern for the BT and GDH groups.
    ''' </summary>
    Private Sub Chk_SelectAll3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll3.CheckedChanged
        If Chk_SelectAll3.Checked = True Then
            Chk_BT_Yes.Checked = True
            Chk_BT_No.Checked = True
            Chk_BT_All.Checked = True


            Chk_GDH_Yes.Checked = True
            Chk_GDH_No.Checked = True
            Chk_GDH_All.Checked = True

        Else
            Chk_BT_Yes.Checked = False
            Chk_BT_No.Checked = False
            Chk_BT_All.Checked = False

            Chk_GDH_Yes.Checked = False
            Chk_GDH_No.Checked = False
            Chk_GDH_All.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Follows the same pattern for the NOS and TOS groups. Here NOS is set before TOS, so any
    ''' per-box handlers fire in that order.
    ''' </summary>
    Private Sub Chk_SelectAll4_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll4.CheckedChanged
        If Chk_SelectAll4.Checked = True Then
            Chk_NOS_Yes.Checked = True
            Chk_NOS_No.Checked = True
            Chk_NOS_All.Checked = True


            Chk_TOS_Yes.Checked = True
            Chk_TOS_No.Checked = True
            Chk_TOS_All.Checked = True


        Else
            Chk_NOS_Yes.Checked = False
            Chk_NOS_No.Checked = False
            Chk_NOS_All.Checked = False


            Chk_TOS_Yes.Checked = False
            Chk_TOS_No.Checked = False
            Chk_TOS_All.Checked = False

        End If
    End Sub

    ''' <summary>
    ''' Sets the same 24 boxes that the four numbered select-all handlers set between them. It does
    ''' not change Chk_SelectAll1 to Chk_SelectAll4 themselves. For example, if Chk_SelectAll2 is
    ''' checked and this box is then unchecked, the S and PGSTIN boxes are cleared while
    ''' Chk_SelectAll2 still shows a tick.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged

        If Chk_SelectAll.Checked = True Then
            Chk_PG_Yes.Checked = True
            Chk_PG_No.Checked = True
            Chk_PG_All.Checked = True

            Chk_GT_Yes.Checked = True
            Chk_GT_No.Checked = True
            Chk_GT_All.Checked = True

            Chk_S_Yes.Checked = True
            Chk_S_No.Checked = True
            Chk_S_All.Checked = True

            Chk_PGSTIN_Yes.Checked = True
            Chk_PGSTIN_No.Checked = True
            Chk_PGSTIN_All.Checked = True

            Chk_BT_Yes.Checked = True
            Chk_BT_No.Checked = True
            Chk_BT_All.Checked = True

            Chk_GDH_Yes.Checked = True
            Chk_GDH_No.Checked = True
            Chk_GDH_All.Checked = True

            Chk_TOS_Yes.Checked = True
            Chk_TOS_No.Checked = True
            Chk_TOS_All.Checked = True

            Chk_NOS_Yes.Checked = True
            Chk_NOS_No.Checked = True
            Chk_NOS_All.Checked = True

        Else
            Chk_PG_Yes.Checked = False
            Chk_PG_No.Checked = False
            Chk_PG_All.Checked = False

            Chk_GT_Yes.Checked = False
            Chk_GT_No.Checked = False
            Chk_GT_All.Checked = False

            Chk_S_Yes.Checked = False
            Chk_S_No.Checked = False
            Chk_S_All.Checked = False

            Chk_PGSTIN_Yes.Checked = False
            Chk_PGSTIN_No.Checked = False
            Chk_PGSTIN_All.Checked = False

            Chk_BT_Yes.Checked = False
            Chk_BT_No.Checked = False
            Chk_BT_All.Checked = False

            Chk_GDH_Yes.Checked = False
            Chk_GDH_No.Checked = False
            Chk_GDH_All.Checked = False

            Chk_TOS_Yes.Checked = False
            Chk_TOS_No.Checked = False
            Chk_TOS_All.Checked = False

            Chk_NOS_Yes.Checked = False
            Chk_NOS_No.Checked = False
            Chk_NOS_All.Checked = False

        End If

    End Sub


    ''' <summary>
    ''' Runs once, before the user can touch any checkbox. It sets the shared values that other code
    ''' reads while this form is in use.
    ''' </summary>
    Private Sub Frm_GSTRelatedLedgers_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' GSTCAAT_SelectState picks between two QuickTip labels. Nothing else in this handler
        ' depends on it, so the field list below is the same in both cases.
        If GlobalVariable1.GSTCAAT_SelectState = True Then
            GlobalVariable1.QuickTip = "GST Ledgers Qry"
        Else
            GlobalVariable1.QuickTip = "GST Related Ledgers"
        End If


        ' Clearing first leaves exactly these sixteen names, in this order, on every load. Without
        ' it, opening the form a second time would append a duplicate set to the entries already
        ' in the shared list.
        GlobalVariable1.SelectedFieldsToDisplay.Clear()
        GlobalVariable1.SelectedFieldsToDisplay.Add("Ledger Name")
        GlobalVariable1.SelectedFieldsToDisplay.Add("Parent")
        GlobalVariable1.SelectedFieldsToDisplay.Add("Primary Group")
        GlobalVariable1.SelectedFieldsToDisplay.Add("Address")
        GlobalVariable1.SelectedFieldsToDisplay.Add("State")
        GlobalVariable1.SelectedFieldsToDisplay.Add("Country")
        GlobalVariable1.SelectedFieldsToDisplay.Add("GST Applicable")
        GlobalVariable1.SelectedFieldsToDisplay.Add("GST Registration Type")
        GlobalVariable1.SelectedFieldsToDisplay.Add("GST Type")
        GlobalVariable1.SelectedFieldsToDisplay.Add("Party GSTIN")
        GlobalVariable1.SelectedFieldsToDisplay.Add("GST Duty Head")
        GlobalVariable1.SelectedFieldsToDisplay.Add("GST Type of Supply")
        GlobalVariable1.SelectedFieldsToDisplay.Add("GST Nature of Supply")
        GlobalVariable1.SelectedFieldsToDisplay.Add("GST Appropriate To")
        ' The two balance fields come last, after the ledger details and GST attributes, so they
        ' are the final entries in the list.
        GlobalVariable1.SelectedFieldsToDisplay.Add("Opening Balance")
        GlobalVariable1.SelectedFieldsToDisplay.Add("Closing Balance")

    End Sub
End Class
