' Radio-button handlers toggle the custom voucher group: the gateway option hides it, while the
' custom option calls both financial-year routines before showing it.
Imports System.ComponentModel.Design
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports Microsoft.Office.Interop

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Vch.CheckedChanged
        ' The event also fires on unchecking, and this guard leaves that case alone.
        If (Rb_TallyGateway_Vch.Checked) Then
            Grp_CustomVch.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom_Vch.CheckedChanged
        If (Rb_Custom_Vch.Checked) Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_CustomVch.Visible = True
        End If
    End Sub

End Class
