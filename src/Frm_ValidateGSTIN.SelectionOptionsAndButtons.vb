' Handles the option and button events of the GSTIN validation form. Three radio buttons switch
' group-box visibility so that one mode's panel shows at a time. Master check boxes mirror their
' state onto the category boxes and the input-field list, and other buttons open modal dialogs.
' Cancel closes the form and turns Excel's alerts and screen updating back on through the add-in's
' shared Application.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF

Partial Public Class Frm_ValidateGSTIN
    Inherits System.Windows.Forms.Form

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ' The flag is set as the string "False", not a Boolean; alerts and screen updating are
        ' turned back on after closing so Excel returns to normal display.
        SavedTemplate_ModifiedStatus = "False"
        Me.Close()
        GC.Collect()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        ' Opens the GSTIN.html topic in the help file named by TCAAT_gReHelpFile.
        Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "GSTIN.html")
    End Sub

    Private Sub Rb_Single_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Single.CheckedChanged
        ' CheckedChanged also fires for the button being cleared, so this check limits the work to
        ' the newly selected mode.
        If Rb_Single.Checked = True Then
            GroupBox3.Visible = True
            GroupBox2.Visible = False
            Grp_GSTIN.Visible = False
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Multiple_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Multiple.CheckedChanged
        ' Multiple mode shows GroupBox2 alone.
        If Rb_Multiple.Checked = True Then
            GroupBox2.Visible = True
            GroupBox3.Visible = False
            Grp_GSTIN.Visible = False
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Details_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Details.CheckedChanged
        ' Details mode is the only case that shows two groups, Grp_GSTIN and GroupBox4.
        If Rb_Details.Checked = True Then
            Grp_GSTIN.Visible = True
            GroupBox4.Visible = True
            GroupBox3.Visible = False
            GroupBox2.Visible = False
        End If
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' Copies the master state onto all nine category boxes, so unticking it clears every
        ' category, including ones ticked one by one.
        If Chk_SelectAll.Checked = True Then
            Chk_Normal.Checked = True
            Chk_TaxCollector.Checked = True
            Chk_TaxDeductor.Checked = True
            Chk_NonResidentForeigntaxpayers.Checked = True
            Chk_InputServiceDistributor.Checked = True
            Chk_UnBodies.Checked = True
            Chk_OtherNotofiedPersons.Checked = True
            Chk_TaxReturnPreparer.Checked = True
            Chk_TemporaryID.Checked = True
        Else
            Chk_Normal.Checked = False
            Chk_TaxCollector.Checked = False
            Chk_TaxDeductor.Checked = False
            Chk_NonResidentForeigntaxpayers.Checked = False
            Chk_InputServiceDistributor.Checked = False
            Chk_UnBodies.Checked = False
            Chk_OtherNotofiedPersons.Checked = False
            Chk_TaxReturnPreparer.Checked = False
            Chk_TemporaryID.Checked = False
        End If
    End Sub

    Private Sub Rb_Select_StateCode_Click(sender As Object, e As EventArgs) Handles Rb_Select_StateCode.Click
        Try
            ' Bound to Click rather than CheckedChanged, so clicking an already selected button
            ' opens the state-code dialog again; the dialog is disposed once it closes.
            If Rb_Select_StateCode.Checked = True Then
                Dim StateCode As New Frm_StateCode
                StateCode.ShowDialog()
                StateCode.Dispose()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Rb_Select_Assess_Type_Click(sender As Object, e As EventArgs) Handles Rb_Select_Assess_Type.Click
        Try
            If Rb_Select_Assess_Type.Checked = True Then
                Dim Assee_TYpe As New Frm_AssesseeType
                Assee_TYpe.ShowDialog()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_LstSelFldSelAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LstSelFldSelAll.CheckedChanged
        If Chk_LstSelFldSelAll.Checked = True Then
            ' Selects or clears the input-field list to match the master box.
            SelectAll(Lst_SelInputFld)
        Else
            UnSelectAll(Lst_SelInputFld)
        End If
    End Sub

    Private Sub EmpCol()
        Try
            Dim k As Long
            Dim q As Long
            q = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' Goes from the last used column down to 1 because each deletion shifts later columns
            ' left; with 5 columns and column 3 empty, deleting it leaves columns 1 and 2 in
            ' place.
            For k = q To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(k)) = 0 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, k).value IsNot DBNull.Value Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(k).EntireColumn.Delete()
                    End If
                End If
            Next k
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

        ' The tip dialog opens only while TCAAT_SelectState is True.
        If TCAAT_SelectState Then
            Dim TagTIP As New Frm_TCAAT_TipOftheDay
            TagTIP.ShowDialog()
        End If
    End Sub

    Private Sub Chk_TrimAndCleanColumns_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TrimAndCleanColumns.CheckedChanged
        If Chk_TrimAndCleanColumns.Checked Then
            Try
                processThread.Show("Validating Column Name And Identifying Column Data Type...Please Wait")
                LoadGlobalVariables()
                ' A CheckVal of 1 after loading globals ends the handler before the dialog;
                ' otherwise it is reset to 0 and the progress display closed first.
                If CheckVal = 1 Then Exit Sub
                CheckVal = 0
                EndProgressBar()
                Dim TRimClean As New Frm_TrimAndClean
                TRimClean.ShowDialog()
            Catch ex As Exception
                ' Closes the progress display, then shows the error text in an eCAAT information
                ' box.
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If
    End Sub
End Class
