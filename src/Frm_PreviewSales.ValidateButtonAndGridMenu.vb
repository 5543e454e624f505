' Handles the sales preview form's validation button, output-option radio buttons and the
' edit-mode right-click menu of the preview grid. Validation runs the two checks first and then
' picks a message from the counters they leave in form state. Editing is locked until the user
' confirms on a double-click, and only then do cell edits and the row menu respond. The shared row
' index rindex is set on each right-click and read by the Insert, Delete and Copy commands.
Imports System.Data.OleDb
Imports WINCER_PF

Partial Public Class Frm_PreviewSales
    Inherits System.Windows.Forms.Form


    Private Sub btn_Validate_Click(sender As Object, e As EventArgs) Handles btn_Validate.Click
        Try
            ' The progress display is closed by EndPrb both after the checks and in every branch,
            ' including the error path, so it never stays open behind a message box.
            processThread.Show("Validating data...Please wait")

            ValidateMandatoryFields()
            ValidateDebitAndCredit()
            EndPrb()

            ' Zero in both counters means valid. With And, both sides are always evaluated, and
            ' the four branches cover each combination of zero and non-zero.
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
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btn_VchType_Click(sender As Object, e As EventArgs) Handles btn_VchType.Click
        Try
            ' The dialog is modal, so this handler waits for it to close before disposing it. Any
            ' error is swallowed.
            Dim Form = New Frm_Input_VoucherTypes
            Form.Text = "Create Voucher Types"
            Form.Type = "Create"
            Form.ShowDialog()
            Form.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Runs on both checking and unchecking CheckBox1, so either change selects the Tally data
        ' option.
        rb_LoadTallyData.Checked = True
    End Sub

    Private Sub rb_CurrentWorkbook_CheckedChanged(sender As Object, e As EventArgs) Handles rb_CurrentWorkbook.CheckedChanged
        ' Picking the current workbook hides the file name, folder and browse controls, since
        ' there is no new file to name.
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

    Private Sub dgv_PreviewData_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgv_PreviewData.CellBeginEdit
        ' Edits only happen after double-click consent. The column comes from CurrentCell and the
        ' row from the event.
        If editModeOn Then
            Dim colIndx As Integer = dgv_PreviewData.CurrentCell.ColumnIndex
            Dim clr As Color = dgv_PreviewData.Rows(e.RowIndex).Cells(colIndx).Style.BackColor
            ' Alpha is left out, so a cell coloured RGB(255,192,192) gives "#FFC0C0" and is reset
            ' to white as its edit starts. Any other colour is left alone.
            Dim hexCode As String = $"#{clr.R:X2}{clr.G:X2}{clr.B:X2}"
            If hexCode = "#FFC0C0" Then
                dgv_PreviewData.Rows(e.RowIndex).Cells(colIndx).Style.BackColor = Color.White
            End If
        End If
    End Sub

    Private Sub dgv_PreviewData_DoubleClick(sender As Object, e As EventArgs) Handles dgv_PreviewData.DoubleClick
        ' There is no path here that sets editModeOn back to False, so consent is asked once.
        If editModeOn = False Then
            If MessageBox.Show("Do you want to edit the data?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                editModeOn = True
                dgv_PreviewData.ReadOnly = False
            End If
        End If
    End Sub

    Private Sub dgv_PreviewData_MouseDown(sender As Object, e As MouseEventArgs) Handles dgv_PreviewData.MouseDown
        If (e.Button = MouseButtons.Right And editModeOn = True) Then
            ' HitTest returns -1 outside any row, and the menu is then not assigned. Insert, Delete
            ' and Copy use the row under the pointer, while Paste uses the current row.
            rindex = dgv_PreviewData.HitTest(e.X, e.Y).RowIndex
            If rindex >= 0 Then
                dgv_PreviewData.ContextMenuStrip = cms_InsertRow
            Else
                dgv_PreviewData.ContextMenuStrip = Nothing
            End If
            If rb_LoadTallyData.Checked = False Then
                ' The fifth menu item is shown only while the Tally data option is selected.
                cms_InsertRow.Items(4).Visible = False
            Else
                cms_InsertRow.Items(4).Visible = True
            End If
        End If
    End Sub

    Private Sub tsm_InsertRowMenu_Click(sender As Object, e As EventArgs) Handles tsm_InsertRowMenu.Click
        Try
            ' Inserts a blank row at the clicked position, which pushes the clicked row down by
            ' one. Errors are ignored.
            dgv_PreviewData.Rows.Insert(rindex)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeleteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteRowToolStripMenuItem.Click
        Try
            dgv_PreviewData.Rows.RemoveAt(rindex)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CopyRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyRowToolStripMenuItem.Click
        Try
            ' Only the index is kept. Values are read at paste time, so later edits to that row
            ' are pasted, and inserts or deletes above it change which row is copied.
            CopyRowIndex = rindex


        Catch ex As Exception

        End Try
    End Sub

    Private Sub PasteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteRowToolStripMenuItem.Click
        Try
            PasteRowIndex = dgv_PreviewData.CurrentRow.Index
            ' Inserting at the current row shifts every row at or below it down by one. For
            ' example, copying row 5 and pasting at row 2 reads from row 6, while copying row 1
            ' and pasting at row 3 still reads row 1.
            dgv_PreviewData.Rows.Insert(PasteRowIndex)
            Dim sourceIndex As Integer = CopyRowIndex
            If CopyRowIndex >= PasteRowIndex Then sourceIndex += 1
            For col = 0 To dgv_PreviewData.ColumnCount - 1
                dgv_PreviewData.Rows(PasteRowIndex).Cells(col).Value = dgv_PreviewData.Rows(sourceIndex).Cells(col).Value
            Next

        Catch ex As Exception

        End Try
    End Sub
    Private Sub CreateLedgerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateLedgerToolStripMenuItem.Click

        Dim _list As New List(Of Object)
        Try
            ' Led_Name of every row is captured before the ledger dialog opens. It is written back
            ' by row position once LoadLedgers has run.
            _list = (From row As DataGridViewRow In dgv_PreviewData.Rows
                     Select row.Cells("Led_Name").Value).ToList()
        Catch ex As Exception

        End Try


        Dim form = New Frm_AlterLedgersNew
        form.Text = "Create Ledgers"
        form.Type = "Create"
        form.Grp_ImportTo.Enabled = True
        form.ShowDialog()
        form.Dispose()
        ' LoadLedgers runs after the dialog closes. The saved names are then written back by
        ' position.
        LoadLedgers()


        Try
            For i = 0 To _list.Count - 1
                ' Each row has its own Try, so one failing row does not stop the rows after it.
                Try
                    dgv_PreviewData.Rows(i).Cells("Led_Name").Value = _list(i).ToString
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try


        Try
            ' The current row then gets CreatedLedgerNameBank, which replaces the name just
            ' restored to that row.
            dgv_PreviewData.Rows(dgv_PreviewData.CurrentCell.RowIndex).Cells("Led_Name").Value = CreatedLedgerNameBank
        Catch ex As Exception

        End Try

    End Sub
    Private Sub ViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewToolStripMenuItem.Click
        Try
            Dim _frm As New Frm_SalesVchFormView
            _frm.BankName = BankName
            ' The form receives the grid itself, not a copy, together with the current row index.
            _frm.dgv_SalesVchData = dgv_PreviewData
            _frm.Indx = dgv_PreviewData.CurrentCell.RowIndex
            _frm.ShowDialog()
            _frm.Dispose()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub RB_XML_CheckedChanged(sender As Object, e As EventArgs) Handles RB_XML.CheckedChanged
        Try
            ' The XML layout is applied on any change of RB_XML without testing Checked. The Excel
            ' handler re-applies its own layout when that option is selected.
            rb_CurrentWorkbook.Visible = False
            rb_NewWB.Visible = False
            Label1.Visible = False
            txt_FileName.Visible = False
            txt_FolderPath.Visible = True
            btn_BrowseForFolder.Visible = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RB_Excelsheet_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Excelsheet.CheckedChanged
        Try
            If RB_Excelsheet.Checked = True Then
                rb_CurrentWorkbook.Visible = True
                rb_NewWB.Visible = True
                ' The file controls follow rb_CurrentWorkbook, the same way its own handler sets
                ' them.
                Label1.Visible = Not rb_CurrentWorkbook.Checked
                txt_FileName.Visible = Not rb_CurrentWorkbook.Checked
                txt_FolderPath.Visible = Not rb_CurrentWorkbook.Checked
                btn_BrowseForFolder.Visible = Not rb_CurrentWorkbook.Checked
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
