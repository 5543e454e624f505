' Sets the form's QuickTip text on load from two select-state flags, and on Cancel closes the form
' and turns the host application's screen updating and alerts back on.
Imports Microsoft
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Runtime.Remoting.Messaging
Imports System.Data.OleDb
Imports System.Management
Imports System.Windows.Forms
Partial Public Class Frm_GeneralInfo
    Inherits System.Windows.Forms.Form

    Private Sub Frm_GeneralInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' GSTCAAT_SelectState is checked first, so it wins when both flags are true; only the
        ' TCAAT_Pro case gets "General".
        If GSTCAAT_SelectState = True Then
            QuickTip = "General Info"
        ElseIf TCAAT_Pro_SelectState = True Then
            QuickTip = "General"
        Else
            QuickTip = "General Info"
        End If
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' These run after Close, so the host application redraws and shows alerts again.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

End Class
