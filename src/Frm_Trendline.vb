''' <summary>
''' Collects trend-line report options in a dialog and copies them into the shared DB_Trendline
''' values when OK is pressed. Load fills the lists with default choices. The combine option and
''' Select All handlers change other controls while the user edits. OK checks that each ticked
''' condition has a value before it writes anything, and then closes. Cancel writes no settings; it
''' turns the host application's screen updating and alerts back on and closes.
''' </summary>
Public Class Frm_Trendline
    Dim FldName As String = Nothing
    Private Sub Frm_Trendline_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each list is cleared before it is filled, so a repeated load does not add duplicate
        ' entries. The group-by fields are added unchecked, so pressing OK without ticking any
        ' gives empty field lists.
        cmb_DebitColumn.Items.Clear()
        cmb_DebitColumn.Items.Add("Debit")
        cmb_DebitColumn.Items.Add("Credit")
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

    ''' <summary>
    ''' Keeps the choices in the DB_Trendline settings that the calling form's DB_TrendLines reads.
    ''' </summary>
    Private Sub btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        ' Both checks run before any setting is written, so a failed check leaves the earlier
        ' DB_Trendline values untouched.
        If Chk_Count_Occurrence.Checked = True And txt_TrendCondtion.Text = "" Then
            MessageBox.Show("Please Enter Count Occurrence Value.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If Chk_Variances.Checked = True And txt_Resultcondition.Text = "" Then
            MessageBox.Show("Please Enter Variance Value.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        DB_Trendline1 = If(rad_OptionCombine.Checked, "CombineDebitAndCredit", "")
        DB_Trendline2 = cmb_DebitColumn.Text
        DB_Trendline3 = cmb_CreditColumn.Text
        DB_Trendline4 = If(Rb_minusdebit.Checked, "Debit", "Credit")
        DB_Trendline5 = cb_BaseColumn.Text
        DB_Trendline7 = cb_TransposeColumn.Text
        ' The lists are cleared first so that pressing OK again does not append to the earlier
        ' selection. Both lists receive the same checked fields.
        DB_Trendline9.Clear()
        DB_Trendline19.Clear()
        For Each fld As Object In lstGrpSelFlds.CheckedItems
            DB_Trendline9.Add(fld.ToString)
            DB_Trendline19.Add(fld.ToString)
        Next
        DB_Trendline10 = If(Chk_Count_Occurrence.Checked, "Occurence", "")
        ' An unticked condition stores "0" rather than leaving the earlier text in place.
        DB_Trendline11 = If(Chk_Count_Occurrence.Checked, txt_TrendCondtion.Text, "0")
        DB_Trendline12 = If(Chk_Variances.Checked, "Variance", "")
        DB_Trendline13 = If(Chk_Variances.Checked, txt_Resultcondition.Text, "0")
        ' Each statistic is listed by name when ticked and with an "NA" prefix when not.
        DB_Trendline14.Clear()
        For Each stat As CheckBox In {Chk_Count, Chk_Sum, Chk_Average, Chk_Minimum, Chk_Maximum, Chk_MVF}
            ' Substring(4) drops the four-character "Chk_" prefix, so Chk_Count gives "Count" and
            ' an unticked Chk_MVF gives "NAMVF".
            Dim statName As String = stat.Name.Substring(4)
            DB_Trendline14.Add(If(stat.Checked, statName, "NA" & statName))
        Next
        If rb_SparkLine.Checked = True Then DB_Trendline15 = "Sparklines"
        If rb_Lines.Checked = True Then
            DB_Trendline16 = "Lines"
        ElseIf rb_Column.Checked = True Then
            DB_Trendline16 = "Column"
        ElseIf rb_winLoss.Checked = True Then
            DB_Trendline16 = "WinLoss"
        End If
        Me.Close()
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        ' This puts these host application settings back to True before closing; none of the
        ' dialog's choices are saved.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Me.Close()

    End Sub
    Private Sub rad_OptionCombine_CheckedChanged(sender As Object, e As EventArgs) Handles rad_OptionCombine.CheckedChanged
        If rad_OptionCombine.Checked = True Then
            Me.Grp_Combine_Column.Visible = True
            cb_TransposeColumn.Items.Clear()
            ' In combined mode the transpose list holds only the one name returned for
            ' "DebitCredit" and is locked, so the user cannot pick another column.
            FldName = CheckListOfFieldName("DebitCredit")
            cb_TransposeColumn.Items.Add(FldName)
            cb_TransposeColumn.SelectedIndex = 0
            cb_TransposeColumn.Enabled = False
        Else
            Me.Grp_Combine_Column.Visible = False
            cb_TransposeColumn.Enabled = True
            cb_TransposeColumn.Items.Clear()
            ' Leaving combined mode replaces the list built in Load with the entries of gCFNum.
            For i As Integer = 0 To gCFNum.Count - 1
                cb_TransposeColumn.Items.Add(gCFNum(i))
            Next
            cb_TransposeColumn.SelectedIndex = 0
        End If

    End Sub
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' Unticking Select All clears all six statistics, including ones that were ticked one at a
        ' time.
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
