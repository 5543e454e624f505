''' <summary>
''' Shows the GST state codes (the same list the GSTIN validation offers) for reference.
''' </summary>
Public Class Frm_StateCode

    Private Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub
End Class
