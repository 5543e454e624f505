Public Class Frm_TCAAT_TrendLines
    Dim FldName As String = Nothing
    Private Sub Frm_TCAAT_TrendLines_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmb_DebitColumn.Items.Clear()
        cmb_DebitColumn.Items.Add("Debit")
        cmb_DebitColumn.Items.Add("Credit")
        ' The two lists are in opposite order, so index 0 defaults to Debit as primary and Credit
        ' as secondary.
        cmb_DebitColumn.SelectedIndex = 0
        cmb_CreditColumn.Items.Clear()
        cmb_CreditColumn.Items.Add("Credit")
        cmb_CreditColumn.Items.Add("Debit")
        cmb_CreditColumn.SelectedIndex = 0
        cb_BaseColumn.Items.Clear()
        cb_BaseColumn.Items.Add("LedgerName")
        cb_BaseColumn.SelectedIndex = 0
        cb_TransposeColumn.Items.Clear()
        cb_TransposeColumn.Items.Add("Debit")
        cb_TransposeColumn.Items.Add("Credit")
        cb_TransposeColumn.SelectedIndex = 0
        lstGrpSelFlds.Items.Clear()
        lstGrpSelFlds.Items.Add("LedgerName")
        lstGrpSelFlds.Items.Add("VchType")

    End Sub

    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click

    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        ' Turns Excel screen updating and alerts back on before closing, so Cancel does not leave
        ' them off.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Me.Close()

    End Sub
    Private Sub rad_OptionCombine_CheckedChanged(sender As Object, e As EventArgs) Handles rad_OptionCombine.CheckedChanged
        If rad_OptionCombine.Checked = True Then
            Me.Grp_Combine_Column.Visible = True
            cb_TransposeColumn.Items.Clear()
            ' When combining, the single combined field is the only trendline column, and the box
            ' is locked so it cannot be changed.
            FldName = CheckListOfFieldName("DebitCredit")
            cb_TransposeColumn.Items.Add(FldName)
            cb_TransposeColumn.SelectedIndex = 0
            cb_TransposeColumn.Enabled = False
        Else
            Me.Grp_Combine_Column.Visible = False
            cb_TransposeColumn.Enabled = True
            cb_TransposeColumn.Items.Clear()
            ' gCFNum must hold at least one entry, because selecting index 0 on an empty list
            ' throws ArgumentOutOfRangeException.
            For i As Integer = 0 To gCFNum.Count - 1
                cb_TransposeColumn.Items.Add(gCFNum(i))
            Next
            cb_TransposeColumn.SelectedIndex = 0
        End If

    End Sub
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            Chk_Count.Checked = True
            Chk_Sum.Checked = True
            Chk_Average.Checked = True
            Chk_Minimum.Checked = True
            Chk_Maximum.Checked = True
            Chk_MVF.Checked = True
        Else
            Chk_Count.Checked = False
            Chk_Sum.Checked = False
            Chk_Average.Checked = False
            Chk_Minimum.Checked = False
            Chk_Maximum.Checked = False
            Chk_MVF.Checked = False
        End If

    End Sub

End Class
