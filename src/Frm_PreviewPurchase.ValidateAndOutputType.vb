' Checks the purchase preview grid before output and switches which output-option controls are
' shown. The Validate button runs the mandatory-field check and then the debit/credit check. Each
' check resets its own shared counter (MandatoryInvalidCnt, DebitCreditValid), then raises it and
' colours failing cells pink with a tooltip. The click handler reads the two counters only after
' both checks have run, and picks a message from them. The radio-button handlers show or hide the
' folder, file-name and workbook controls for Excel or XML output, and another button opens a
' voucher-type dialog.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Partial Public Class Frm_PreviewPurchase
    Inherits System.Windows.Forms.Form

    '************************************ Declarations ***************************************

    '************************* Validate Buttons Click *********************************

    Private Sub btn_Validate_Click(sender As Object, e As EventArgs) Handles btn_Validate.Click
        Try

            ' The wait message is shown before the checks start, because both checks walk every
            ' grid row.
            WINCER_PF.processThread.Show("Validating data...Please wait")

            ' Both checks must finish before the counters are compared below, since each check
            ' resets its counter at its start.
            Call ValidateMandatoryFields()          'Validate Mandatory fields
            Call ValidateDebitAndCredit()           'Validate Debit and Credit values

            Call GlobalVariable1.EndPrb()

            ' The four branches cover every zero/non-zero pair of the two counters. For example,
            ' one empty ledger name and all vouchers balanced gives MandatoryInvalidCnt = 1 and
            ' DebitCreditValid = 0, which selects the mandatory-data message.
            If (MandatoryInvalidCnt = 0 And DebitCreditValid = 0) Then
                MessageBox.Show("Mandatory data and Totals are valid.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Call GlobalVariable1.EndPrb()
                Exit Sub
            ElseIf (MandatoryInvalidCnt <> 0 And DebitCreditValid <> 0) Then
                Call GlobalVariable1.EndPrb()
                MessageBox.Show("Please enter the mandatory data and verify the debit and credit values for highlighted cells", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf (MandatoryInvalidCnt <> 0 And DebitCreditValid = 0) Then
                Call GlobalVariable1.EndPrb()
                MessageBox.Show("Please enter the data required for the mandatory fields.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            ElseIf (DebitCreditValid <> 0 And MandatoryInvalidCnt = 0) Then
                Call GlobalVariable1.EndPrb()
                MessageBox.Show("The debit and credit values for the highlighted cells are not tallying.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Call GlobalVariable1.EndPrb()

        Catch ex As Exception
        End Try

    End Sub

    '********************************* Validate Mandatory fields *********************************************

    Protected Sub ValidateMandatoryFields()
        Try
            ' The counter counts empty cells, not rows, so a row missing both the date and the
            ' voucher number adds 2.
            MandatoryInvalidCnt = 0

            For Each row As DataGridViewRow In dgv_PreviewData.Rows
                ' The grid's blank entry row is skipped, so it is never counted or coloured as
                ' missing data.
                If Not row.IsNewRow Then
                    ' Only the marks of an earlier run are cleared; a ledger marked as missing
                    ' from the books keeps its mark.
                    For Each colName As String In {"TrDate", "Led_Name", "VchType", "VchNumber"}
                        If row.Cells(colName).ToolTipText = "Mandatory data." Then
                            row.Cells(colName).Style.BackColor = Color.Empty
                            row.Cells(colName).ToolTipText = ""
                        End If
                    Next
                    ' Convert.ToString turns Nothing and database nulls into an empty string.
                    If String.IsNullOrEmpty(Convert.ToString(row.Cells("TrDate").Value)) Then
                        ' The tooltip text set here must match the text tested in the clearing
                        ' loop above, or this mark would survive the next run.
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("TrDate").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("TrDate").ToolTipText = "Mandatory data."
                    End If
                    If String.IsNullOrEmpty(Convert.ToString(row.Cells("Led_Name").Value)) Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("Led_Name").ToolTipText = "Mandatory data."
                    End If
                    If String.IsNullOrEmpty(Convert.ToString(row.Cells("VchType").Value)) Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("VchType").ToolTipText = "Mandatory data."
                    End If
                    If String.IsNullOrEmpty(Convert.ToString(row.Cells("VchNumber").Value)) Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("VchNumber").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("VchNumber").ToolTipText = "Mandatory data."
                    End If
                End If

            Next

        Catch ex As Exception
        End Try
    End Sub

    '**************************** Validate Debit and Credit values ********************************

    Protected Sub ValidateDebitAndCredit()
        Try

            ' The counter counts unbalanced vouchers, not rows, and restarts at zero on each
            ' validation.
            DebitCreditValid = 0

            Dim debit As Decimal = 0
            Dim credit As Decimal = 0
            Dim indexPos As New List(Of Integer)
            ' Every row's Debit and Credit marks are cleared here, because a voucher that now
            ' balances is not revisited to remove its old mark.
            For Each clearRow As DataGridViewRow In dgv_PreviewData.Rows
                clearRow.Cells("Debit").Style.BackColor = Color.Empty
                clearRow.Cells("Debit").ToolTipText = ""
                clearRow.Cells("Credit").Style.BackColor = Color.Empty
                clearRow.Cells("Credit").ToolTipText = ""
            Next

            ' Consecutive rows with the same SlNo form one voucher. Their amounts are summed until
            ' the next row's SlNo differs, and then the group is compared.
            For index As Integer = 0 To (dgv_PreviewData.Rows.Count - 1) Step 1
                Try

                    ' Example: SlNo 1, 1, 2 with debits 100, 0 and credits 0, 100. Row 0 matches
                    ' row 1, so it is summed (100, 0). Row 1 differs from row 2, so it is summed
                    ' (100, 100) and the group is checked.
                    If (dgv_PreviewData.Rows(index).Cells("SlNo").Value = dgv_PreviewData.Rows(index + 1).Cells("SlNo").Value) Then
                        indexPos.Add(index)
                        Try
                            ' If a cell cannot be converted to Decimal, the empty Catch leaves the
                            ' sum unchanged, so that cell counts as zero.
                            debit = debit + Convert.ToDecimal(dgv_PreviewData.Rows(index).Cells("Debit").Value)
                        Catch ex As Exception
                        End Try
                        Try
                            credit = credit + Convert.ToDecimal(dgv_PreviewData.Rows(index).Cells("Credit").Value)
                        Catch ex As Exception
                        End Try

                    Else
                        ' The last row of a group is still recorded and summed before the
                        ' comparison, so it is marked along with the rest of its group.
                        indexPos.Add(index)
                        Try
                            debit = debit + Convert.ToDecimal(dgv_PreviewData.Rows(index).Cells("Debit").Value)
                        Catch ex As Exception
                        End Try
                        Try
                            credit = credit + Convert.ToDecimal(dgv_PreviewData.Rows(index).Cells("Credit").Value)
                        Catch ex As Exception
                        End Try
                        ' The comparison is exact Decimal equality, so even a one-paisa difference
                        ' fails.
                        If (debit = credit) Then
                            debit = 0
                            credit = 0
                            indexPos.Clear()
                        Else
                            ' Example: a group with debit 100 and credit 90 over rows 3 and 4 adds
                            ' 1 to the counter and colours both Debit and Credit cells of both
                            ' rows.
                            DebitCreditValid = DebitCreditValid + 1
                            For nextIndex As Integer = 0 To (indexPos.Count - 1) Step 1
                                dgv_PreviewData.Rows(indexPos(nextIndex)).Cells("Debit").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(indexPos(nextIndex)).Cells("Debit").ToolTipText = "Debit & Credit does not Tally"
                                dgv_PreviewData.Rows(indexPos(nextIndex)).Cells("Credit").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(indexPos(nextIndex)).Cells("Credit").ToolTipText = "Debit & Credit does not Tally"

                            Next
                            ' The sums and row list are reset, so the next voucher starts from
                            ' zero.
                            debit = 0
                            credit = 0
                            indexPos.Clear()
                        End If

                    End If


                Catch ex As Exception
                End Try

            Next

        Catch ex As Exception
        End Try
    End Sub

    Private Sub btn_VchType_Click(sender As Object, e As EventArgs) Handles btn_VchType.Click
        Try
            ' Type is set to "Create" before the dialog opens. ShowDialog is modal, so this form
            ' waits until the dialog closes.
            Dim Form_D As New Frm_Input_VoucherTypes

            Form_D.Text = "Create Voucher Types"
            Form_D.Type = "Create"

            Form_D.ShowDialog()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub rb_CurrentWB_CheckedChanged(sender As Object, e As EventArgs) Handles rb_CurrentWB.CheckedChanged
        ' While the current-workbook option is checked, the folder, file-name and browse controls
        ' and Label1 are hidden. Unchecking it shows them again.
        If rb_CurrentWB.Checked = True Then
            txt_FolderPath.Visible = False
            txt_FileName.Visible = False
            btn_BrowseForFolder.Visible = False
            Label1.Visible = False
        Else
            txt_FolderPath.Visible = True
            txt_FileName.Visible = True
            btn_BrowseForFolder.Visible = True
            Label1.Visible = True
        End If
    End Sub

    Private Sub RB_Excelsheet_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Excelsheet.CheckedChanged
        Try
            ' Choosing Excel shows both workbook options and every path control, whichever
            ' workbook option is currently checked.
            rb_CurrentWB.Visible = True
            rb_NewWorkbook.Visible = True
            txt_FolderPath.Visible = True
            txt_FileName.Visible = True
            btn_BrowseForFolder.Visible = True
            Label1.Visible = True

        Catch ex As Exception

        End Try
    End Sub

    Private Sub RB_XML_CheckedChanged(sender As Object, e As EventArgs) Handles RB_XML.CheckedChanged
        Try
            ' XML output keeps only the folder path and the browse button, so a folder is asked
            ' for but no file name or workbook choice.
            rb_CurrentWB.Visible = False
            rb_NewWorkbook.Visible = False
            txt_FolderPath.Visible = True
            txt_FileName.Visible = False
            btn_BrowseForFolder.Visible = True
            Label1.Visible = False
        Catch ex As Exception

        End Try
    End Sub

End Class
