' On load, calls GettingActiveFinYearStart and then GettingActiveFinYearEnd, each in its own Try
' so an exception from the first doesn't stop the second, then gives Btn_Ok focus.
Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

    Private Sub Frm_LedgerVoucherNew_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception
        End Try
        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception
        End Try
        Me.Btn_Ok.Select()
        Me.Btn_Ok.Focus()
    End Sub

End Class
