''' <summary>
''' Form for viewing PAN details, with an empty load handler and a Cancel button that closes it.
''' </summary>
Public Class Frm_ViewPAN

    Private Sub Frm_ViewPAN_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
