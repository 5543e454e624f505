' Builds a preview table from the bank statement grid and switches input controls when option
' buttons change. PreviewData creates a fresh 35-column dtPreview on each call, then copies the
' serial number, date, voucher type and number, ledger names and amounts from every grid row. The
' remaining columns are created but left empty here. CellToDouble backs the amount checks so that
' blank or null cells count as zero.
Imports WINCER_PF
Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    Protected Sub PreviewData()

        Try

            ' The wait message is shown before any work, and both the normal exit and the Catch
            ' path call GlobalVariable1.EndPrb afterwards.
            processThread.Show("Loading data...Please wait")
            ' A new table replaces any earlier preview, so repeated calls never append to old
            ' rows.
            dtPreview = New DataTable
            dtPreview.Columns.Add("SlNo")
            dtPreview.Columns.Add("Date")
            dtPreview.Columns.Add("LedgerName")
            dtPreview.Columns.Add("VchType")
            dtPreview.Columns.Add("VchNumber")
            dtPreview.Columns.Add("Debit")
            dtPreview.Columns.Add("Credit")
            dtPreview.Columns.Add("CorrLedgerName")
            dtPreview.Columns.Add("Trans Type(Cheque/Others)")
            dtPreview.Columns.Add("Narration")
            dtPreview.Columns.Add("Value Date") '11
            dtPreview.Columns.Add("Cheque No")
            dtPreview.Columns.Add("Party Name")
            dtPreview.Columns.Add("Buyer Name")
            dtPreview.Columns.Add("Invoice No")
            dtPreview.Columns.Add("Entered By") '16
            dtPreview.Columns.Add("Bill Due Date")
            dtPreview.Columns.Add("GSTIN")
            dtPreview.Columns.Add("GST Registration Type")
            dtPreview.Columns.Add("PAN") '20
            dtPreview.Columns.Add("VAT TIN No")
            dtPreview.Columns.Add("CST No")
            dtPreview.Columns.Add("Address")
            dtPreview.Columns.Add("Country")
            dtPreview.Columns.Add("State Name")
            dtPreview.Columns.Add("Place Of Supply") '26
            dtPreview.Columns.Add("Cost Category")
            dtPreview.Columns.Add("Cost Centre")
            dtPreview.Columns.Add("CC Debit")
            dtPreview.Columns.Add("CC Credit") '30
            dtPreview.Columns.Add("Bill Type")
            dtPreview.Columns.Add("Ref Name")
            dtPreview.Columns.Add("Credit Period")
            dtPreview.Columns.Add("BW Debit")
            dtPreview.Columns.Add("BW Credit")

            Dim BankName As String = ""
            BankName = txt_BankName.Text

            Dim CreditorDebtorNoHideColIndex As Integer = 0
            CreditorDebtorNoHideColIndex = 1

            Dim TrDt As DateTime = Nothing
            Dim VchrNo As String = Nothing
            Dim BeforeChangeTrDt As DateTime = Nothing
            Dim BeforeChangeVchrNo As String = Nothing
            Dim RBAmt As String = Nothing
            Dim newRow As Data.DataRow

            Dim DebitAmt As String = Nothing
            Dim CreditAmt As String = Nothing
            Dim CorrLedgerName As String = Nothing

            ' Cells are read by column name, so a grid lacking a column such as SlNo, TrDate or
            ' DebitAmt throws, and control moves to the Catch.
            For Each dgvRow As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows

                newRow = dtPreview.NewRow
                newRow("SlNo") = dgvRow.Cells("SlNo").Value
                newRow("Date") = dgvRow.Cells("TrDate").Value
                newRow("VchType") = dgvRow.Cells("VchrType").Value
                newRow("VchNumber") = dgvRow.Cells("VchrNo").Value
                CorrLedgerName = dgvRow.Cells("CorrespondingLedgerName").Value
                If Not CorrLedgerName = "" Or Not CorrLedgerName = Nothing Then
                    newRow("CorrLedgerName") = CorrLedgerName
                End If
                newRow("LedgerName") = dgvRow.Cells("PartyName").Value

                ' The Double result is stored in a String, so zero compares as "0". For example, a
                ' blank cell gives 0, then "0", and Debit is left empty instead of showing 0.
                DebitAmt = CellToDouble(dgvRow.Cells("DebitAmt").Value)
                If DebitAmt = "0" Then
                    newRow("Debit") = Nothing
                Else
                    ' Non-zero amounts are read again from the cell itself, so the column holds a
                    ' Double. For example, "1500.50" is stored as 1500.5.
                    newRow("Debit") = Convert.ToDouble(dgvRow.Cells("DebitAmt").Value)
                End If
                CreditAmt = CellToDouble(dgvRow.Cells("CreditAmt").Value)
                If CreditAmt = "0" Then
                    newRow("Credit") = Nothing
                Else
                    newRow("Credit") = Convert.ToDouble(dgvRow.Cells("CreditAmt").Value)
                End If

                dtPreview.Rows.Add(newRow)
            Next


            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' On failure the table keeps its columns but loses all rows, so no partial preview
            ' remains. The Nothing check covers a failure before any table was assigned.
            If dtPreview IsNot Nothing Then dtPreview.Rows.Clear()
            GlobalVariable1.EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function CellToDouble(value As Object) As Double
        If value Is Nothing OrElse IsDBNull(value) OrElse value.ToString().Trim() = "" Then Return 0
        Return Convert.ToDouble(value)
    End Function

    ''' <summary>
    ''' The handler does not read Checked, so the same enable and disable is applied whenever the
    ''' button changes in either direction.
    ''' </summary>
    Private Sub rb_CorrespondingColumn_CheckedChanged(sender As Object, e As EventArgs) Handles rb_CorrespondingColumn.CheckedChanged
        Try
            cb_CorrLedgerColumn.Enabled = True
            cb_Ledgers.Enabled = False
        Catch ex As Exception
        End Try
    End Sub
    Private Sub RB_VoucherType_CheckedChanged(sender As Object, e As EventArgs) Handles RB_VoucherType.CheckedChanged
        Try
            ' Only the checked case acts. Unchecking leaves txt_VchType visible and cb_vchType
            ' hidden.
            If RB_VoucherType.Checked = True Then
                cb_vchType.Visible = False
                txt_VchType.Visible = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RB_Date_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Date.CheckedChanged
        Try
            If RB_Date.Checked = True Then
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
