' Sets up a monthly income and expenditure form in the host application. On load it fetches the
' active financial year's start and end, each in its own Try so that one failure doesn't stop the
' other. When the user GST flag is set, it then preselects ledgers containing "GST". Cancel closes
' the form and restores the host's alerts and screen updating.
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class Frm_IncomeExpenditure_Monthly
    Inherits System.Windows.Forms.Form

    Private Sub Frm_IncomeExpenditure_Monthly_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Screen updating and alerts are off while the form loads; Cancel turns both back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        DB_PriGrp_Status = "False"

        Try
            GettingActiveFinYearStart()

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Unable to get the financial year start: " & ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

        End Try

        Try
            GettingActiveFinYearEnd()

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Unable to get the financial year end: " & ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

        End Try

        Try
            If AllGSTTrans_User = True Then
                ' The custom start and end periods are copied only when both flags are true;
                ' otherwise the date boxes keep their current text.
                If AllGSTTrans_Custom = True Then
                    Ext_StrDate.Text = StartPeriod
                    Ext_EndDate.Text = EndPeriod
                End If

                Rb_Containing.Checked = True
                Txt_Containing.Text = "GST"

                ' Containing mode and the "GST" text are set before this call, so both are in
                ' place when the ledger list loads.
                Call LoadContainsLedger()
                Chk_Con_SelectAll.Checked = True
                Exit Sub
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Unable to load the ledgers: " & ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
