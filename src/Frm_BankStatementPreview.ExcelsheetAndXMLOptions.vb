' Shows or hides the export controls to match the chosen output: the Excel option reveals the
' folder, file name and workbook choices, while the XML option keeps only the folder path and its
' browse button.
Partial Public Class Frm_BankStatementPreview
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This runs on both checking and unchecking, since the Checked value is never read.
    ''' </summary>
    Private Sub RB_Excelsheet_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Excelsheet.CheckedChanged
        Try

            txt_FolderPath.Visible = True
            Label1.Visible = True
            btn_BrowseForFolder.Visible = True
            txt_FileName.Visible = True
            rb_CurrentWB.Visible = True
            rb_NewWorkbook.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RB_XML_CheckedChanged(sender As Object, e As EventArgs) Handles RB_XML.CheckedChanged
        Try
            rb_CurrentWB.Visible = False
            rb_NewWorkbook.Visible = False
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
            Label1.Visible = False
            txt_FileName.Visible = False
        Catch ex As Exception

        End Try
    End Sub

End Class
