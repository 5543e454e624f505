''' <summary>
''' Shows the help file named by TCAATAudit_gReHelpFile with this form as parent, at its contents or
''' search page as the shared gReHelpVal selects.
''' </summary>
Public Class Frm_TCAATAudit_HelpForm
    Sub TCAATAuditHelpFileLoad()
        Try
            If (gReHelpVal = 1) Then
                Help.ShowHelp(Me, TCAATAudit_gReHelpFile, HelpNavigator.TableOfContents, "")
            ElseIf (gReHelpVal = 2) Then
                Help.ShowHelp(Me, TCAATAudit_gReHelpFile, HelpNavigator.Find, "")
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Frm_TCAATAudit_HelpForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
