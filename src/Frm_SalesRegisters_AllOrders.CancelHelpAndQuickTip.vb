' Handles the Cancel, Help and Quick Tip buttons by closing the form, opening its help topic or
' showing a modal tip dialog.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Net.Http
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Partial Public Class Frm_SalesRegisters_AllOrders
	Inherits System.Windows.Forms.Form

	Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
		' Turns Excel's screen redraw and alert prompts back on once the form closes.
		Globals.ThisAddIn.Application.ScreenUpdating = True
		Globals.ThisAddIn.Application.DisplayAlerts = True
	End Sub

	Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
		Try

			' Any exception here is swallowed, so a failed help call just does nothing.
			System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Salesallorders.html")
		Catch ex As Exception
		End Try
	End Sub

	Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
		' Using disposes the tip form after ShowDialog returns, since closing a modal dialog does
		' not dispose it.
		Using frmTip As New Frm_TCAAT_TipOftheDay
			frmTip.ShowDialog()
		End Using
	End Sub

End Class
