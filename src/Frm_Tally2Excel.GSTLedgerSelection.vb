' When the select radio button is clicked and ends up checked, the form shows four tax checkbox
' and textbox pairs (SGST, IGST, CGST and Cess) and opens a ledger-name selection dialog modally.
' Each checkbox's click handler then makes its paired textbox editable only while that box is
' checked.
Partial Public Class Frm_Tally2Excel
    Inherits System.Windows.Forms.Form

    Private Sub Rb_Select_Click(sender As Object, e As EventArgs) Handles Rb_Select.Click
        Try
            If Rb_Select.Checked Then
                Chk_SGST_Check.Visible = True
                Txt_SGST.Visible = True
                Chk_IGST_Check.Visible = True
                Txt_IGST.Visible = True
                Chk_CGST_Check.Visible = True
                Txt_CGST.Visible = True
                Chk_Cess_Check.Visible = True
                Txt_Cess.Visible = True

                ' The Using block disposes the dialog once ShowDialog returns, and its
                ' DialogResult is not read here.
                Using _Form = New Frm_SelectLedgerName
                    _Form.ShowDialog()
                End Using
            End If
        Catch ex As Exception
            ' Any error from showing the controls or the dialog appears as an informational
            ' message box instead of leaving the click handler.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

    Private Sub Chk_SGST_Check_Click(sender As Object, e As EventArgs) Handles Chk_SGST_Check.Click
        Try
            ' Between them, the two branches always set Enabled equal to Checked.
            If Chk_SGST_Check.Checked Then
                Txt_SGST.Enabled = True
            ElseIf Not Chk_SGST_Check.Checked Then
                Txt_SGST.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_IGST_Check_Click(sender As Object, e As EventArgs) Handles Chk_IGST_Check.Click
        Try
            ' The IGST textbox follows the same rule as SGST.
            If Chk_IGST_Check.Checked Then
                Txt_IGST.Enabled = True
            ElseIf Not Chk_IGST_Check.Checked Then
                Txt_IGST.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_CGST_Check_Click(sender As Object, e As EventArgs) Handles Chk_CGST_Check.Click
        Try
            ' The CGST textbox follows the same rule.
            If Chk_CGST_Check.Checked Then
                Txt_CGST.Enabled = True
            ElseIf Not Chk_CGST_Check.Checked Then
                Txt_CGST.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_Cess_Check_Click(sender As Object, e As EventArgs) Handles Chk_Cess_Check.Click
        Try
            ' The Cess textbox follows the same rule.
            If Chk_Cess_Check.Checked Then
                Txt_Cess.Enabled = True
            ElseIf Not Chk_Cess_Check.Checked Then
                Txt_Cess.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
