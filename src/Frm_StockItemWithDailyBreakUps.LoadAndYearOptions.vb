' Toggles the custom-year group: checking the custom option runs both GettingActiveFinYear
' routines and then shows the group, while checking the active-year option hides it.
Partial Public Class Frm_StockItemWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    Private Sub Frm_StockItemWithDailyBreakUps_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Rb_Inv_ActiveFinYr_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_ActiveFinYr_New.CheckedChanged
        ' CheckedChanged also fires when a button is unchecked, so each handler acts only when its
        ' own button becomes checked.
        If Rb_Inv_ActiveFinYr_New.Checked = True Then
            Grp_CustomYr_New.Visible = False
        End If
    End Sub

    Private Sub Rb_Inv_CustomYr_New_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Inv_CustomYr_New.CheckedChanged
        If Rb_Inv_CustomYr_New.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_CustomYr_New.Visible = True
        End If
    End Sub
End Class
