' Runs setup when the form loads and handles its Cancel and Help buttons. Load sets QuickTip and
' then calls GettingActiveFinYearStart and GettingActiveFinYearEnd.
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Assurance_VerifyTrans_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        QuickTip = "Exceptions"

        Try
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try
        ' This is a separate Try, so a failure in the start call does not skip the end call.
        ' Errors are dropped silently.
        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try

        Exit Sub


    End Sub


    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click

        Me.Close()
        ' These run after Close and switch the host application's screen updating and alerts back
        ' on.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Exit Sub
    End Sub

    Private Sub Btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help.Click
        Try
            ' The flag only picks which help file to open; both branches open the same topic, and
            ' any error is ignored.
            If TCAAT_Pro_SelectState = True Then
                Help.ShowHelp(Me, gReHelpFile_TCPro, HelpNavigator.Topic, "Exceptions.html")
            Else
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Exceptions.html")
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
