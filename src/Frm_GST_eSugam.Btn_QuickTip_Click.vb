' Handles the quick tip button click by opening a new tip form modally.
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.SqlServer.Server
Imports Newtonsoft.Json
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_GST_eSugam
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim ShowTip As New Frm_TCAAT_TipOftheDay
        ' ShowDialog blocks input to this form until the tip window closes.
        ShowTip.ShowDialog()
    End Sub
End Class
