' Opens a fixed topic from a configured help file when the help button is clicked.
Imports System.Data.OleDb

Imports System.Threading.Thread
Imports System.Drawing.Drawing2D

Imports WINCER_GRD
Imports WINCER_PF

Partial Public Class Frm_Tally2Excel
    Inherits Form

    Private Sub Btn_help_Click(sender As Object, e As EventArgs) Handles Btn_help.Click
        ' Clicking does nothing unless GSTCAAT_SelectState is set.
        If GlobalVariable1.GSTCAAT_SelectState Then
            ' Opens the XMLFormat.html topic inside the file named by GSTCAAT_gReHelpFile, with
            ' this form as parent.
            Help.ShowHelp(Me, GlobalVariable1.GSTCAAT_gReHelpFile, HelpNavigator.Topic, "XMLFormat.html")
        End If
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

    End Sub

End Class
