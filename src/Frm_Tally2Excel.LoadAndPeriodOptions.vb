' Prepares the Tally-to-Excel form when it loads and switches which period inputs are shown. On
' load it reads the active financial year bounds, puts "GST" in the filter, loads ledger names and
' selects them all. It then copies every checked ledger name into the shared GlobalVariable1 list.
' The two radio handlers show the custom date pickers and labels, or hide them when the active
' period is chosen.
Partial Public Class Frm_Tally2Excel
    Inherits System.Windows.Forms.Form

    Private Sub Frm_Tally2Excel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        GlobalVariable1.QuickTip = "Tally2Excel"
        ' Errors from the financial-year lookups are swallowed, so loading continues even if they
        ' fail.
        Try
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try

        Try
            ' Clearing the box first makes setting it True below a real change, so its
            ' CheckedChanged event fires then.
            Chk_Con_SelectAll.Checked = False

        Catch ex As Exception

        End Try

        Try
            ' The flag is the string "False" or "True", and becomes "True" only if select-all ends
            ' checked.
            GlobalVariable1.LedgerSelectAll = "False"
            Txt_Containing.Text = "GST"
            LoadLedgerName()
            Chk_Con_SelectAll.Checked = True
            ' Emptying the list first means it holds only the currently checked names, with
            ' nothing left from earlier.
            GlobalVariable1.ArySelectLedgerName.Clear()
            If Chk_Con_SelectAll.Checked = True Then
                GlobalVariable1.LedgerSelectAll = "True"
            End If
            Try
                For i As Integer = 0 To Chk_Containing.CheckedItems.Count - 1
                    GlobalVariable1.ArySelectLedgerName.Add(Chk_Containing.CheckedItems(i).ToString)
                Next
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' If anything fails, the list is cleared so no partial selection remains.
            GlobalVariable1.ArySelectLedgerName.Clear()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    Private Sub Btn_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Call Me.Close()
    End Sub
    ''' <summary>
    ''' One click fires both radio handlers, and both give the same visibility, so their order does
    ''' not matter.
    ''' </summary>
    Private Sub Rb_Active_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Active.CheckedChanged
        Try
            If Rb_Active.Checked = True Then
                Label6.Visible = False
                Label2.Visible = False
                Dtp_StartDate.Visible = False
                Dtp_EndDate.Visible = False
            ElseIf Rb_Custom.Checked = True Then
                Label6.Visible = True
                Label2.Visible = True
                Dtp_StartDate.Visible = True
                Dtp_EndDate.Visible = True
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Rb_Custom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Custom.CheckedChanged
        Try
            If Rb_Custom.Checked = True Then
                Label6.Visible = True
                Label2.Visible = True
                Dtp_StartDate.Visible = True
                Dtp_EndDate.Visible = True
            ElseIf Rb_Active.Checked = True Then
                Label6.Visible = False
                Label2.Visible = False
                Dtp_StartDate.Visible = False
                Dtp_EndDate.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
