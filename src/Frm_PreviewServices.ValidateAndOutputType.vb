' Validates the rows of the preview grid before output, and switches the output controls to match
' the chosen format. The validate button runs two passes over dgv_PreviewData. One counts empty
' mandatory cells into MandatoryInvalidCnt. The other sums Debit and Credit over runs of adjacent
' rows that share a SlNo and counts unbalanced runs into DebitCreditValid. The button handler then
' reads both counters to pick a message, so both passes must run first, and each pass resets its
' own counter. Three radio-button handlers show or hide the file name, folder path, browse button
' and Label1 for the chosen format and workbook option.
Partial Public Class Frm_PreviewServices
    Inherits System.Windows.Forms.Form

    Private Sub btn_Validate_Click(sender As Object, e As EventArgs) Handles btn_Validate.Click
        Try
            WINCER_PF.processThread.Show("Validating data...Please wait")
            ValidateMandatoryFields()
            ValidateDebitAndCredit()
            ' EndPrb is called once both passes finish and again in each branch and in the catch,
            ' so it is reached on every path.
            GlobalVariable1.EndPrb()

            ' The message is chosen from two counters, each read only as zero or non-zero, giving
            ' four combinations.
            If MandatoryInvalidCnt = 0 And DebitCreditValid = 0 Then
                MessageBox.Show("Mandatory data and Totals are valid.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf MandatoryInvalidCnt <> 0 And DebitCreditValid <> 0 Then
                GlobalVariable1.EndPrb()
                MessageBox.Show("Please enter the mandatory data and verify the debit and credit values for highlighted cells", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf MandatoryInvalidCnt <> 0 And DebitCreditValid = 0 Then
                GlobalVariable1.EndPrb()
                MessageBox.Show("Please enter the data required for the mandatory fields.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf DebitCreditValid <> 0 And MandatoryInvalidCnt = 0 Then
                GlobalVariable1.EndPrb()
                MessageBox.Show("The debit and credit values for the highlighted cells are not tallying.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                GlobalVariable1.EndPrb()
            End If

        Catch ex As Exception
            GlobalVariable1.EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub
    Protected Sub ValidateMandatoryFields()
        ' An exception here ends the scan with no message, and the count and highlights gathered
        ' so far still stand.
        Try
            MandatoryInvalidCnt = 0
            For Each row As DataGridViewRow In dgv_PreviewData.Rows

                ' The grid's blank new-entry row is skipped so it is never counted as missing
                ' data.
                If Not row.IsNewRow Then
                    ' Because Or does not short-circuit, Convert.ToString also runs on Nothing and
                    ' gives "". Date and number values are checked as text.
                    If row.Cells("TrDate").Value Is Nothing Or Convert.ToString(row.Cells("TrDate").Value) = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        ' Each empty cell adds one, so a row with all four fields blank adds 4.
                        ' Highlights set here are not cleared by this method.
                        row.Cells("TrDate").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("TrDate").ToolTipText = "Mandatory data."
                    End If


                    If row.Cells("Led_Name").Value Is Nothing Or row.Cells("Led_Name").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("Led_Name").ToolTipText = "Mandatory data."
                    End If


                    If row.Cells("VchType").Value Is Nothing Or row.Cells("VchType").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("VchType").ToolTipText = "Mandatory data."
                    End If


                    If row.Cells("VchNumber").Value Is Nothing Or Convert.ToString(row.Cells("VchNumber").Value) = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("VchNumber").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("VchNumber").ToolTipText = "Mandatory data."
                    End If

                End If

            Next
        Catch ex As Exception

        End Try


    End Sub
    Protected Sub ValidateDebitAndCredit()
        ' DebitCreditValid counts unbalanced groups, not rows.
        DebitCreditValid = 0
        Try
            Dim Debit As Decimal = 0
            Dim Credit As Decimal = 0
            ' RowIndex holds the rows of the group being summed, so a mismatch can mark every row
            ' of that group.
            Dim RowIndex As New List(Of Integer)
            For i = 0 To dgv_PreviewData.Rows.Count - 1

                ' A failure while handling one row skips the rest of that row but keeps the
                ' running totals and indices.
                Try
                    ' Only adjacent rows are compared. If the next row has the same SlNo, the
                    ' group stays open. Otherwise this row closes it. For example, SlNo 1,1,2 with
                    ' Debit 100,0,50 and Credit 0,100,0 gives a balanced group 1 (100=100), but
                    ' group 2 is flagged because 50≠0.
                    If i + 1 < dgv_PreviewData.Rows.Count AndAlso dgv_PreviewData.Rows(i).Cells("SlNo").Value = dgv_PreviewData.Rows(i + 1).Cells("SlNo").Value Then

                        RowIndex.Add(i)

                        Try

                            ' Nothing converts to 0. Values that cannot be converted are skipped,
                            ' so that cell adds nothing to the total.
                            Debit += Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Debit").Value)
                        Catch ex As Exception
                        End Try
                        Try
                            Credit += Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Credit").Value)
                        Catch ex As Exception
                        End Try

                    Else

                        RowIndex.Add(i)

                        Try
                            Debit += Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Debit").Value)
                        Catch ex As Exception
                        End Try
                        Try
                            Credit += Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Credit").Value)
                        Catch ex As Exception
                        End Try

                        ' When the group balances, the sums and indices are reset so the next
                        ' group starts at zero.
                        If Debit = Credit Then
                            Debit = 0
                            Credit = 0
                            RowIndex.Clear()
                        Else
                            ' Both the Debit and the Credit cell of each row in the group get a
                            ' pink colour and a tooltip.
                            DebitCreditValid = DebitCreditValid + 1
                            For j = 0 To RowIndex.Count - 1
                                dgv_PreviewData.Rows(RowIndex(j)).Cells("Debit").Style.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(RowIndex(j)).Cells("Debit").ToolTipText = "Debit & Credit does not Tally"
                                dgv_PreviewData.Rows(RowIndex(j)).Cells("Credit").Style.BackColor = System.Drawing.ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(RowIndex(j)).Cells("Credit").ToolTipText = "Debit & Credit does not Tally"
                            Next
                            ' The sums and indices are reset after marking, so one bad group does
                            ' not carry into the next.
                            Debit = 0
                            Credit = 0
                            RowIndex.Clear()
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub
    Private Sub rb_CurrentWorkbook_CheckedChanged(sender As Object, e As EventArgs) Handles rb_CurrentWorkbook.CheckedChanged
        ' Writing to the current workbook needs no destination, so the file, folder and browse
        ' controls are hidden.
        If rb_CurrentWorkbook.Checked = True Then
            txt_FileName.Visible = False
            txt_FolderPath.Visible = False
            btn_BrowseForFolder.Visible = False
            Label1.Visible = False
        Else
            txt_FileName.Visible = True
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
            Label1.Visible = True
        End If
    End Sub

    Private Sub RB_Excelsheet_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Excelsheet.CheckedChanged
        Try
            If RB_Excelsheet.Checked = True Then
                ' Choosing the Excel sheet sets the destination controls back to match the
                ' workbook option, after the XML choice may have changed them.
                txt_FileName.Visible = Not rb_CurrentWorkbook.Checked
                txt_FolderPath.Visible = Not rb_CurrentWorkbook.Checked
                btn_BrowseForFolder.Visible = Not rb_CurrentWorkbook.Checked
                Label1.Visible = Not rb_CurrentWorkbook.Checked
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RB_XML_CheckedChanged(sender As Object, e As EventArgs) Handles RB_XML.CheckedChanged
        Try
            If RB_XML.Checked Then
                ' XML output hides the workbook choice and the file name but keeps the folder path
                ' and browse button.
                rb_CurrentWorkbook.Visible = False
                rb_NewWB.Visible = False
                Label1.Visible = False
                txt_FileName.Visible = False
                txt_FolderPath.Visible = True
                btn_BrowseForFolder.Visible = True
            Else
                ' Unchecking only brings back the workbook options. The Excel-sheet handler sets
                ' the other controls.
                rb_CurrentWorkbook.Visible = True
                rb_NewWB.Visible = True
            End If

        Catch ex As Exception

        End Try
    End Sub

End Class
