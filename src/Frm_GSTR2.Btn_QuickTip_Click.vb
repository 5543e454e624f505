' Opens the tip-of-the-day window as a modal dialog when the quick-tip button is clicked, then
' frees it.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D
Imports System.Net.Http
Imports System.Net.NetworkInformation
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports iTextSharp.text.pdf
Imports Newtonsoft
Imports iTextSharp.text
Imports WINCER_Tab
Imports WINCER_GRD
Imports WINCER_PF
Imports Microsoft.Win32.TaskScheduler
Imports System.Management
Partial Public Class Frm_GSTR2
    Inherits System.Windows.Forms.Form


    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim _Frm_TCAAT_TipOftheDay As New Frm_TCAAT_TipOftheDay
        ' ShowDialog blocks here until the tip window closes.
        _Frm_TCAAT_TipOftheDay.ShowDialog()
        ' A modal form is hidden rather than disposed when closed, so it is released here; each
        ' click creates a new one.
        _Frm_TCAAT_TipOftheDay.Dispose()
    End Sub
End Class
