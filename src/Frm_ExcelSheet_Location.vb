''' <summary>
''' Collects where an Excel workbook should go and hands the choice back through three shared
''' GlobalVariable1 fields. Load clears them, OK fills them from the radio buttons and text boxes
''' and closes the form, and Cancel only closes, so the fields stay Nothing.
''' </summary>
Public Class Frm_ExcelSheet_Location
    Private Sub Frm_ExcelSheet_Location_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GlobalVariable1.ExcelSheetLoc_NewWB = Nothing
        GlobalVariable1.ExcelSheetLoc_WBLocation = Nothing
        GlobalVariable1.ExcelSheetLoc_WBName = Nothing
    End Sub

    Private Sub Btn_SelectPath_Click(sender As Object, e As EventArgs) Handles Btn_SelectPath.Click
        Try
            If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Txt_ExistingLocation.Text = FolderBrowserDialog1.SelectedPath
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' If neither radio button is checked, ExcelSheetLoc_NewWB stays Nothing, but location and
        ' name are still set.
        If Rb_ExistingWorkbook.Checked = True Then
            GlobalVariable1.ExcelSheetLoc_NewWB = "Old_WB"
        Else
            If Rb_NewWorkbook.Checked = True Then
                GlobalVariable1.ExcelSheetLoc_NewWB = "New_WB"
            End If

        End If
        ' The trailing backslash lets the name be appended directly: C:\Data becomes C:\Data\.
        GlobalVariable1.ExcelSheetLoc_WBLocation = Txt_ExistingLocation.Text + "\"
        ' The .xlsx suffix is added even when the name box is hidden or empty.
        GlobalVariable1.ExcelSheetLoc_WBName = Txt_TempName.Text & ".xlsx"
        Me.Close()

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub Rb_NewWorkbook_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_NewWorkbook.CheckedChanged
        Try
            ' The name box, path box and browse button show only for a new workbook.
            If Rb_NewWorkbook.Checked = True Then
                Label5.Visible = True
                Txt_TempName.Visible = True
                Txt_ExistingLocation.Visible = True
                Btn_SelectPath.Visible = True
            Else
                Label5.Visible = False
                Txt_TempName.Visible = False
                Txt_ExistingLocation.Visible = False
                Btn_SelectPath.Visible = False
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
