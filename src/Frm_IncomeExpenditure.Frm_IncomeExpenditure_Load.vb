' Prepares a form whose load step switches off host screen updating and alerts, runs the active
' financial-year lookups, and may preset a "GST" ledger filter. The preset happens only when
' AllGSTTrans_User is True. The pickers take StartPeriod and EndPeriod only when
' AllGSTTrans_Custom is also True. Cancel closes the form and turns both host settings back on.
Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_Containing As System.Windows.Forms.RadioButton
    Friend WithEvents Ext_StrDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Ext_EndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Txt_Containing As System.Windows.Forms.TextBox
    Friend WithEvents Chk_Con_SelectAll As System.Windows.Forms.CheckBox

    Private Sub Frm_IncomeExpenditure_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Screen updating and alerts stay off for as long as the form is open, and cmdCancel_Click
        ' is where they are switched back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        DB_PriGrp_Status = "False"
        ' Each step has its own Try with an empty Catch, so a failure is discarded and the later
        ' steps still run.
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try

        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try
        Try
            If AllGSTTrans_User = True Then
                If AllGSTTrans_Custom = True Then
                    ' When AllGSTTrans_Custom is False, the pickers keep whatever dates they
                    ' already had.
                    Ext_StrDate.Text = StartPeriod
                    Ext_EndDate.Text = EndPeriod
                End If
                Rb_Containing.Checked = True
                Txt_Containing.Text = "GST"
                LoadContainsLedger()
                Chk_Con_SelectAll.Checked = True
            End If
        Catch ex As Exception

        End Try


    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' The host settings are restored only after Close returns.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub


End Class
