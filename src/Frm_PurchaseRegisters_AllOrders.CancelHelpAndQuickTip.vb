' Wires the purchase-register form's Cancel, Help and Quick Tip buttons: Cancel closes the form
' and switches the host application's screen updating and alerts on, Help opens a help-file topic,
' and Quick Tip shows a modal tip dialog.
Imports BlueprismPPT
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Win32
Imports Newtonsoft
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Text
Imports System.Management
Imports System.Management.Instrumentation
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_PurchaseRegisters_AllOrders
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Close()
        ' Both host settings are set to True whatever their earlier state.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        ' Any error from showing help is caught and ignored, leaving the form open.
        Try
            System.Windows.Forms.Help.ShowHelp(Me, GlobalVariable1.TCAAT_gReHelpFile, HelpNavigator.Topic, "Purchaseallorders.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' The Using block disposes the tip form after ShowDialog returns, because closing a modal
        ' dialog does not dispose it.
        Using frmTOTD As New Frm_TCAAT_TipOftheDay
            frmTOTD.ShowDialog()
        End Using
    End Sub
End Class
