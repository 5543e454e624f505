' When the form loads, it calls the three Clear methods and then Field, showing any exception from
' Field in a message box.
Partial Public Class Frm_DayBookFilter
    Inherits System.Windows.Forms.Form

#Region "Form Load"

    Private Sub Frm_DayBookFilter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ClearField()
        ClearFilter()
        ClearValue()
        Try
            Field()

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
#End Region

End Class
