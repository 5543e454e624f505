''' <summary>
''' Form for viewing TAN details; clicking Cancel closes the form.
''' </summary>
Public Class Frm_ViewTAN

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
