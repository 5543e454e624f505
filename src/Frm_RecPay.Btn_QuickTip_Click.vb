' Handles the Btn_QuickTip click by showing a Frm_TCAAT_TipOftheDay form modally.
Imports System.Drawing.BufferedGraphicsManager
Imports Microsoft.VisualBasic.Logging
Imports UtilityHelper
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Management
Imports System.Windows.Forms


Partial Public Class Frm_RecPay
    Inherits System.Windows.Forms.Form

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' Using disposes the form after ShowDialog returns, because closing a modal form hides it
        ' rather than disposing it.
        Using Obj_Frm As New Frm_TCAAT_TipOftheDay
            Obj_Frm.ShowDialog()
        End Using
    End Sub
End Class
