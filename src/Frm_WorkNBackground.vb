Public Class Frm_WorkNBackground

    Private Sub Frm_WorkNBackground_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '----------SET DEFAULT SAVE LOCATION-------------
        Txt_ExistingLocation.Text = "C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates"

    End Sub

    ''' <summary>
    ''' The saved folder gets a trailing backslash so a file name can be appended directly.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click

        '------------SET FINAL SAVE LOCATION VARIABLE----------
        If String.IsNullOrWhiteSpace(Txt_ExistingLocation.Text) Then
            MessageBox.Show("Please select a save location.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        WNB_SaveLocation = Txt_ExistingLocation.Text & "\"



        '---------SAVE STATUS FOR POPPING THE FINAL RESULT BOOK----------
        If Chk_OpenResultWorkBookStatus.Checked = True Then
            ' Mirrors the checkbox, which starts checked, so the result opens unless the user
            ' unticks it.
            WNB_OpenWBookStatus = True
        Else : WNB_OpenWBookStatus = False
        End If

        Me.Close()

    End Sub

    ''' <summary>
    ''' Nothing is stored here, so earlier save settings stay in effect.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    Private Sub Rb_ExistingWorkbook_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_ExistingWorkbook.CheckedChanged

        '-----------DEFAULT SAVE LOCATION-----------
        'CHECK IF THE EXISTING RADIO BUTTON IS CHECKED
        If Rb_ExistingWorkbook.Checked = True Then
            ' Environment.UserName gives each Windows user a separate default folder.
            Txt_ExistingLocation.Text = "C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\Templates"
            Txt_ExistingLocation.Enabled = False
            Btn_SelectPath.Visible = False
        End If

    End Sub

    Private Sub Rb_NewWorkbook_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_NewWorkbook.CheckedChanged

        '-----------USER SPECIFIED LOCATION-----------
        'CHECK IF THE NEW WORK BOOK RADIO BUTTON IS CHECKED
        If Rb_NewWorkbook.Checked = True Then
            ' Clearing the box stops the default path from silently becoming the user's choice.
            Txt_ExistingLocation.Text = ""
            Txt_ExistingLocation.Enabled = True
            Btn_SelectPath.Visible = True
        End If

    End Sub

    Private Sub Btn_SelectPath_Click(sender As Object, e As EventArgs) Handles Btn_SelectPath.Click
        Try
            'User will use this to specify the location
            If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                ' Only OK replaces the text; cancelling the browser keeps any typed path.
                Txt_ExistingLocation.Text = FolderBrowserDialog1.SelectedPath
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
