' Clicking Btn_QuickTip opens a new Frm_TCAAT_TipOftheDay window as a modal dialog.
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Mixpanel
Imports Newtonsoft.Json
Imports WINCER_GRD

Partial Public Class Frm_GeneralInfo
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

        Dim _Frm As New Frm_TCAAT_TipOftheDay
        ' ShowDialog blocks this handler until that window closes; each click creates a fresh
        ' instance.
        _Frm.ShowDialog()

    End Sub
End Class
