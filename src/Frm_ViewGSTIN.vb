''' <summary>
''' Form for viewing GSTIN details; its Cancel button closes it.
''' </summary>
Public Class Frm_ViewGSTIN

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
