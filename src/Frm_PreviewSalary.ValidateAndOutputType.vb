' Checks the salary preview grid before it is output, and shows or hides the output-destination
' controls to match the chosen format. The Validate button runs the mandatory-field check and then
' the debit/credit check. Each check resets its own form-level counter (MandatoryInvalidCnt,
' DebitCreditValid), counts its failures and marks the failing cells with a pink background and a
' tooltip. The handler then reads both counters to pick a message. The radio-button handlers only
' toggle the Visible state of the file name, folder, browse and workbook-choice controls.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_PF

Partial Public Class Frm_PreviewSalary
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Both validators must run before the counters are read, because each counter is reset only
    ''' inside its own validator. Together the four-way branch covers every zero/non-zero pair of
    ''' counters, so exactly one message is shown per click.
    ''' </summary>
    Private Sub btn_Validate_Click(sender As Object, e As EventArgs) Handles btn_Validate.Click
        Try
            processThread.Show("Validating data...Please wait")
            Call ValidateMandatoryFields()
            Call ValidateDebitAndCredit()
            EndPrb()
            If MandatoryInvalidCnt = 0 And DebitCreditValid = 0 Then
                MessageBox.Show("Mandatory data and Totals are valid.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                EndPrb()
            ElseIf MandatoryInvalidCnt <> 0 And DebitCreditValid <> 0 Then
                EndPrb()
                MessageBox.Show("Please enter the mandatory data and verify the debit and credit values for highlighted cells", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf MandatoryInvalidCnt <> 0 And DebitCreditValid = 0 Then
                EndPrb()
                MessageBox.Show("Please enter the data required for the mandatory fields.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf DebitCreditValid <> 0 And MandatoryInvalidCnt = 0 Then
                EndPrb()
                MessageBox.Show("The debit and credit values for the highlighted cells are not tallying.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                EndPrb()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets MandatoryInvalidCnt to the number of empty mandatory cells, not rows. A row missing
    ''' both its date and its voucher number adds 2. The tooltip text "Mandatory data." also serves
    ''' as the marker that the clearing step looks for on the next run.
    ''' </summary>
    Protected Sub ValidateMandatoryFields()
        Try
            Dim row As DataGridViewRow

            MandatoryInvalidCnt = 0

            For Each row In dgv_PreviewData.Rows
                ' Skips the grid's placeholder row for new entries, which is always empty and
                ' would otherwise add 4 to the count.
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


    ''' <summary>
    ''' Treats consecutive rows that share an SlNo as one voucher and sums their Debit and Credit
    ''' values. When the voucher ends, it compares the two totals. DebitCreditValid counts
    ''' unbalanced vouchers, not rows. For SlNo 1,1,2 with debits 100,0,50 and credits 0,100,0,
    ''' voucher 1 balances at 100/100. Voucher 2 has 50 against 0, so the counter becomes 1 and only
    ''' the third row is highlighted.
    ''' </summary>
    Protected Sub ValidateDebitAndCredit()
        Try
            DebitCreditValid = 0
            Dim debitTotal As Decimal = 0.0
            Dim creditTotal As Decimal = 0.0
            Dim RowIndexes As New List(Of Integer)

            ' Unlike the mandatory check, this clears every Debit and Credit mark on each run, so
            ' earlier highlights never linger.
            For Each clearRow As DataGridViewRow In dgv_PreviewData.Rows
                clearRow.Cells("Debit").Style.BackColor = Color.Empty
                clearRow.Cells("Debit").ToolTipText = ""
                clearRow.Cells("Credit").Style.BackColor = Color.Empty
                clearRow.Cells("Credit").ToolTipText = ""
            Next

            For i As Integer = 0 To dgv_PreviewData.Rows.Count - 1
                Try
                    ' A voucher ends when the next row's SlNo differs or when i is the last row.
                    ' AndAlso stops the lookahead from indexing past the end. Equal SlNo values on
                    ' rows that are not adjacent form separate vouchers.
                    If i + 1 < dgv_PreviewData.Rows.Count AndAlso dgv_PreviewData.Rows(i).Cells("SlNo").Value = dgv_PreviewData.Rows(i + 1).Cells("SlNo").Value Then
                        'Continue to next cells

                        RowIndexes.Add(i)
                        Try
                            ' Convert.ToDecimal turns Nothing into 0. A database null or
                            ' non-numeric text throws, and the empty Catch leaves the total
                            ' unchanged, so such a cell counts as zero.
                            debitTotal = debitTotal + Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Debit").Value)
                        Catch ex As Exception

                        End Try

                        Try
                            creditTotal = creditTotal + Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Credit").Value)
                        Catch ex As Exception

                        End Try
                    Else
                        'Check validity and reset
                        RowIndexes.Add(i)

                        Try
                            debitTotal = debitTotal + Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Debit").Value)
                        Catch ex As Exception

                        End Try

                        Try
                            creditTotal = creditTotal + Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Credit").Value)
                        Catch ex As Exception

                        End Try

                        ' The comparison is exact Decimal equality, so 100.00 against 100.01
                        ' fails.
                        If debitTotal = creditTotal Then
                            'Reset
                            debitTotal = 0.0
                            creditTotal = 0.0
                            RowIndexes.Clear()
                        Else
                            ' Before the highlighting, RowIndexes holds the indexes of every row
                            ' in the finished voucher, so the whole voucher is marked, not just
                            ' its last row.
                            DebitCreditValid = DebitCreditValid + 1
                            'Display error message
                            For j As Integer = 0 To RowIndexes.Count - 1
                                dgv_PreviewData.Rows(RowIndexes(j)).Cells("Debit").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(RowIndexes(j)).Cells("Debit").ToolTipText = "Debit & Credit does not Tally"

                                dgv_PreviewData.Rows(RowIndexes(j)).Cells("Credit").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(RowIndexes(j)).Cells("Credit").ToolTipText = "Debit & Credit does not Tally"
                            Next

                            'Reset
                            debitTotal = 0.0
                            creditTotal = 0.0
                            ' Clearing the totals and indexes here ensures the next voucher starts
                            ' from zero in both branches.
                            RowIndexes.Clear()
                        End If
                    End If
                Catch ex As Exception

                End Try

            Next

        Catch ex As Exception
        End Try
    End Sub


    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' The current-workbook choice hides the file name, folder path, browse button and Label1. Any
    ''' other state shows them again.
    ''' </summary>
    Private Sub rb_CurrentWorkbook_CheckedChanged(sender As Object, e As EventArgs) Handles rb_CurrentWorkbook.CheckedChanged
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

    ''' <summary>
    ''' This runs on both check and uncheck because it never tests Checked. Each run makes the
    ''' workbook choices and path controls visible and empties any previously chosen folder path.
    ''' </summary>
    Private Sub RB_Excelsheet_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Excelsheet.CheckedChanged
        Try
            txt_FileName.Visible = True
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
            Label1.Visible = True
            rb_CurrentWorkbook.Visible = True
            rb_NewWorkbook.Visible = True
            txt_FolderPath.Text = ""
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' For XML the workbook choices and file name are hidden, while the folder path and browse
    ''' button stay visible. This also runs on uncheck, since Checked is not tested.
    ''' </summary>
    Private Sub RB_XML_CheckedChanged(sender As Object, e As EventArgs) Handles RB_XML.CheckedChanged
        Try
            rb_CurrentWorkbook.Visible = False
            rb_NewWorkbook.Visible = False
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
            Label1.Visible = False
            txt_FileName.Visible = False
        Catch ex As Exception

        End Try
    End Sub
End Class
