' Provides a helper that removes columns with an empty first-row cell from the active Excel sheet,
' and two check boxes that each open the ledger voucher dialog modally. Each check box sets its
' own string flag to "True" only while that dialog is open, then resets it to "False" whether the
' dialog closed normally or threw.
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub Delete_EmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim p As Integer
        p = CInt(Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count)

        ' Goes from the last used column down to 1, so a deletion never shifts a column that is
        ' still to be checked. For example, with 5 columns and column 3 blank, deleting column 3
        ' moves columns 4 and 5 left, and both were already tested.
        For z As Integer = p To 1 Step -1
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, z).Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, z).EntireColumn.Delete()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next
    End Sub

    Private Sub Chk_LS_SalesRegistersLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LS_SalesRegistersLedgers.CheckedChanged
        ' Unchecking does nothing; only a change to checked opens the dialog.
        If Chk_LS_SalesRegistersLedgers.Checked = True Then
            TCAAT_AuditSummariesSalesReg_Ledgers = "True"
            Try
                Dim f3 As Frm_LedgerVoucherFinal = New Frm_LedgerVoucherFinal()
                f3.ShowDialog()
            Catch ex As Exception
                TCAAT_AuditSummariesSalesReg_Ledgers = "False"
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' Runs after ShowDialog returns or the catch block ends, so the flag is "True" only
            ' while the dialog is showing.
            TCAAT_AuditSummariesSalesReg_Ledgers = "False"
        End If
    End Sub

    Private Sub Chk_LS_PurchaseRegistersLedgers_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_LS_PurchaseRegistersLedgers.CheckedChanged
        If Chk_LS_PurchaseRegistersLedgers.Checked = True Then
            TCAAT_AuditSummariesPurcReg_Ledgers = "True"
            Try
                Dim f3 As Frm_LedgerVoucherFinal = New Frm_LedgerVoucherFinal()
                f3.ShowDialog()
            Catch ex As Exception
                TCAAT_AuditSummariesPurcReg_Ledgers = "False"
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            TCAAT_AuditSummariesPurcReg_Ledgers = "False"
        End If
    End Sub
End Class
