' Opens the tip-of-the-day window as a modal dialog when the quick-tip button on this form is
' clicked.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports T_CAAT.CLS_CAAT
Imports TabTitleChange
Imports WINCER_GRD
Imports WINCER_TAB
Imports System.Net.Http
Partial Public Class Frm_GSTR3B
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' A new instance is created on every click.
        Dim frmObj As New Frm_TCAAT_TipOftheDay
        ' ShowDialog blocks this form until the tip window closes, and its result is ignored.
        frmObj.ShowDialog()
    End Sub

End Class
