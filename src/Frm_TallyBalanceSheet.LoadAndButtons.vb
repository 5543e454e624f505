' Sets the form's caption, its QuickTip key and its help topic for either a balance sheet or a
' profit-and-loss report, based on BSPnLStatus. On load it calls GettingActiveFinYearStart and
' GettingActiveFinYearEnd. OK turns off Excel alerts and screen updating, runs the matching report
' generator, then closes the form and turns them back on. Cancel only closes the form and restores
' them. The voucher radio buttons show or hide the custom voucher group.
Imports Microsoft.Office.Interop
Partial Public Class Frm_TallyBalanceSheet
    Inherits System.Windows.Forms.Form

    Private Sub Frm_TallyBalanceSheet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Any other BSPnLStatus value leaves the caption and QuickTip unchanged. OK then runs no
        ' generator, and Help shows no topic.
        If BSPnLStatus = "BalanceSheet" Then
            Text = "Balance Sheet"
            QuickTip = "Balance Sheet"
        ElseIf BSPnLStatus = "ProfitAndLoss" Then
            Text = "Profit And Loss"
            QuickTip = "Profit & Loss"
        End If
        ' Each call has its own Try, so a failure in the start lookup is reported and the end
        ' lookup still runs.
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Rb_TallyGateway_Vch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_TallyGateway_Vch.CheckedChanged
        ' Switching buttons fires both CheckedChanged handlers. Each handler acts only when its
        ' own button becomes checked, so the group's visibility follows the selected button.
        If Rb_TallyGateway_Vch.Checked = True Then
            Grp_CustomVch.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_Vch_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rb_Custom_Vch.CheckedChanged
        If Rb_Custom_Vch.Checked = True Then
            Grp_CustomVch.Visible = True
        End If
    End Sub

    Private Sub Btn_OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OK.Click
        ' These stay off while the generator runs.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            If BSPnLStatus = "BalanceSheet" Then
                GenereateBalanceSheet()
            ElseIf BSPnLStatus = "ProfitAndLoss" Then
                GenereateProfitAndLoss()
            End If
        Catch ex As Exception
            ' A failure ends the progress bar and shows the error, and the dialog still
            ' closes and turns Excel alerts and screen updating back on below.
            Call EndProgressBar()
            MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Btn_QuickTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click
        ' The Using block disposes the tip dialog once its modal ShowDialog returns.
        Using FrmTCAAT_TipOftheday As Frm_TCAAT_TipOftheDay = New Frm_TCAAT_TipOftheDay
            FrmTCAAT_TipOftheday.ShowDialog()
        End Using
    End Sub

    Private Sub Btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help.Click
        Try
            If (BSPnLStatus = "BalanceSheet") Then
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "BalanceSheet.html")
            ElseIf (BSPnLStatus = "ProfitAndLoss") Then
                Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ProfitAndLoss.html")
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
