' Event handlers that keep the multiple-company trial balance form's export options consistent as
' the user changes them. The workbook radio buttons show or hide the new-workbook name and folder
' fields. The include checkboxes cascade into one another. The grouping and source radio buttons
' adjust the order-by list and enable or disable GroupBox10. Each radio handler acts only when its
' own button becomes checked, so the handler of the button being unchecked does nothing.
Imports System.Windows.Forms.ComboBox
Partial Public Class Frm_MultipleCompanyTB
    Inherits System.Windows.Forms.Form

    Private Sub Chk_Append_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Append.CheckedChanged

    End Sub
    ''' <summary>
    ''' Hides the name, folder and browse controls, because the active workbook needs no target
    ''' path.
    ''' </summary>
    Private Sub Rb_ActiveWorkbook_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ActiveWorkbook.CheckedChanged
        If Rb_ActiveWorkbook.Checked = True Then
            Txt_WorkBookName.Visible = False
            Btn_Selectpath.Visible = False
            Txt_FolderPath.Visible = False
            Label6.Visible = False
        End If

    End Sub

    Private Sub Rb_NewWorkbook_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_NewWorkbook.CheckedChanged
        If Rb_NewWorkbook.Checked = True Then
            Txt_WorkBookName.Visible = True
            Btn_Selectpath.Visible = True
            Txt_FolderPath.Visible = True
            Label6.Visible = True
        End If
    End Sub

    Private Sub Btn_Selectpath_Click(sender As Object, e As EventArgs) Handles Btn_Selectpath.Click
        ' Checking again here means the folder dialog opens only while a new workbook is the
        ' target.
        If Rb_NewWorkbook.Checked = True Then
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                Txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
            End If
        End If
    End Sub

    Private Sub Chk_SelectAllInclude_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAllInclude.CheckedChanged
        ' Setting chk_Consolidate also runs its handler, which sets chk_consCount itself; the next
        ' line then sets chk_consCount to the same value, so the end state is the same.
        If Chk_SelectAllInclude.Checked = True Then
            Chk_IndexSheet.Checked = True
            Chk_Append.Checked = True
            chk_Consolidate.Checked = True
            chk_consCount.Checked = True
        Else
            Chk_IndexSheet.Checked = False
            Chk_Append.Checked = False
            chk_Consolidate.Checked = False
            chk_consCount.Checked = False
        End If
    End Sub

    Private Sub chk_Consolidate_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Consolidate.CheckedChanged
        ' The count option and the order-by group are shown only while consolidation is on, and
        ' the count box follows the consolidate box.
        If chk_Consolidate.Checked = True Then
            chk_consCount.Checked = True
            chk_consCount.Visible = True
            Grp_OrderBy.Visible = True
        Else
            chk_consCount.Checked = False
            chk_consCount.Visible = False
            Grp_OrderBy.Visible = False
        End If
    End Sub

    Private Sub Rb_LedgerWise_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_LedgerWise.CheckedChanged
        Try
            ' The selection is reset to the first item before entries are removed; if the list is
            ' empty this throws, and the empty Catch ignores it.
            Cbo_OrderBy.SelectedIndex = 0
            If Rb_LedgerWise.Checked = True Then
                Cbo_OrderBy.Items.Remove("Parent")
                Cbo_OrderBy.Items.Remove("Primary Group")
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Rb_Grouped_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Grouped.CheckedChanged
        Try
            Cbo_OrderBy.SelectedIndex = 0
            If Rb_Grouped.Checked = True Then
                Cbo_OrderBy.Items.Remove("Parent")
                Cbo_OrderBy.Items.Remove("Primay Group")
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim T = New Frm_TCAAT_TipOftheDay()
        T.ShowDialog()

    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' Opens the named topic in the help file held by TCAAT_gReHelpFile.
        Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ForMultipleCompanies.html")
    End Sub


    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged

        ' GroupBox10 is disabled for the Tally gateway source and re-enabled when Custom is
        ' chosen.
        If Rb_TallyGateway.Checked = True Then
            GroupBox10.Enabled = False
        End If

    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GroupBox10.Enabled = True
        End If
    End Sub
End Class
