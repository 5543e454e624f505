''' <summary>
''' Shows the bank statement template structure that Frm_BankStatementFormView hands it.
''' </summary>
Public Class Frm_BankStatement

    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Me.Close()
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
End Class
