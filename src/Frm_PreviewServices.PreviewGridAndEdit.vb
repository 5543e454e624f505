' Drives the preview grid of services vouchers: it adds a VchType column, switches the grid into
' edit mode, offers a right-click menu to insert, delete, copy and paste rows, opens the
' ledger-creation and voucher-view dialogs, and exports or imports the grid through Excel. Editing
' depends on the shared editModeOn flag, which only the double-click prompt or the Edit Data
' button set, and which nothing here clears. A right-click stores the row under the pointer in
' rindex, and the insert, delete and copy menu handlers act on that row. Export writes the grid
' with AddDataToExcel, then either keeps the workbook or posts the active sheet into the
' accounting program.
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class Frm_PreviewServices
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "Voucher column inside the datagridview for EXCEL"


    ''' <summary>
    ''' The Try around Remove lets this run more than once: when the column is absent, the exception
    ''' is swallowed and the column is inserted fresh at grid position 3 and display position 3.
    ''' </summary>
    Public Sub VoucherColforExcel()
        Try
            dgv_PreviewData.Columns.Remove("VchType") ' Remove if already added
        Catch ex As Exception

        End Try
        Dim vchtypecolumn As New DataGridViewTextBoxColumn
        vchtypecolumn.HeaderText = "VchType"
        vchtypecolumn.Name = "VchType"
        ' Insert at index 3 needs at least three columns already in the grid, and this call is not
        ' guarded by a Try.
        dgv_PreviewData.Columns.Insert(3, vchtypecolumn)
        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3
        ' Sorting is off for this column, so a click on its header does not reorder the rows.
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = System.Drawing.Color.Red
    End Sub

#End Region

    Private Sub btn_CreateLedgers_Click(sender As Object, e As EventArgs) Handles btn_CreateLedgers.Click
        Dim F As New Frm_AlterLedgersNew
        F.Text = "Create Ledgers"
        F.Type = "Create"
        F.Grp_ImportTo.Enabled = True
        F.ShowDialog()
        F.Dispose()
    End Sub

    ''' <summary>
    ''' Runs only in edit mode. A cell shaded exactly #FFC0C0 goes back to white once the user
    ''' starts editing it, and all other cell colours are left as they are.
    ''' </summary>
    Private Sub dgv_PreviewData_CellBeginEdit(sender As Object,
                                         e As DataGridViewCellCancelEventArgs) Handles dgv_PreviewData.CellBeginEdit
        If editModeOn Then
            Dim ColumnIdentifier As Integer = dgv_PreviewData.CurrentCell.ColumnIndex

            Dim RedStyleColumnIndex As Integer = ColumnIdentifier

            Dim Bcolor As Color = dgv_PreviewData.Rows.Item(e.RowIndex).Cells.Item(RedStyleColumnIndex).Style.BackColor
            ' Each channel becomes two upper-case hex digits, so R=255, G=192, B=192 gives
            ' "#FFC0C0". Alpha is left out, so only the RGB values are compared.
            Dim Bcolor2 As String = String.Format("#{0:X2}{1:X2}{2:X2}", Bcolor.R, Bcolor.G, Bcolor.B)

            'Edit now the color 

            If Bcolor2 = "#FFC0C0" Then
                dgv_PreviewData.Rows.Item(e.RowIndex).Cells.Item(RedStyleColumnIndex).Style.BackColor = Color.White
            End If
        End If
    End Sub
    ''' <summary>
    ''' The prompt appears only while edit mode is off. After the user answers Yes, later
    ''' double-clicks do nothing.
    ''' </summary>
    Private Sub dgv_PreviewData_DoubleClick(sender As Object, e As EventArgs) Handles dgv_PreviewData.DoubleClick
        If editModeOn = False Then
            If MessageBox.Show("Do you want to edit the data?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
            = DialogResult.Yes Then
                editModeOn = True
                dgv_PreviewData.ReadOnly = False
            End If
        End If

    End Sub

    Private Sub dgv_PreviewData_MouseDown(sender As Object, e As MouseEventArgs) Handles dgv_PreviewData.MouseDown
        ' The menu is attached only on a right-click in edit mode. rindex stays stored for the
        ' insert, delete and copy handlers, which work on the row under the pointer, not on the
        ' selected row.
        If e.Button = MouseButtons.Right And editModeOn = True Then


            ' HitTest gives -1 over headers or empty space.
            rindex = dgv_PreviewData.HitTest(e.X, e.Y).RowIndex

            ' The menu is only attached when the click is on a row, and taken off otherwise.
            If Not rindex < 0 Then
                dgv_PreviewData.ContextMenuStrip = cms_InsertRow
            Else
                dgv_PreviewData.ContextMenuStrip = Nothing
            End If

            ' The menu entry at index 4 is visible only when rb_LoadTallyData is checked.
            If rb_LoadTallyData.Checked = False Then
                cms_InsertRow.Items(4).Visible = False
            Else
                cms_InsertRow.Items(4).Visible = True
            End If
        End If
    End Sub
    Private Sub tsm_InsertRowMenu_Click(sender As Object, e As EventArgs) Handles tsm_InsertRowMenu.Click
        Try
            ' Inserts one empty row at rindex, pushing the clicked row down. Any exception is
            ' swallowed, so the menu then does nothing.
            dgv_PreviewData.Rows.Insert(rindex)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub DeleteRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteRowToolStripMenuItem.Click
        Try
            ' Removes the row that was under the pointer at the right-click. A failure is silently
            ' ignored.
            dgv_PreviewData.Rows.RemoveAt(rindex)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CopyRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyRowToolStripMenuItem.Click
        Try
            ' Only the index is kept. The cell values are read when Paste runs, so edits made in
            ' between are pasted too.
            CopyRowIndex = rindex
        Catch ex As Exception

        End Try

    End Sub

    Private Sub PasteRowToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteRowToolStripMenuItem.Click
        Try
            ' Paste targets the current row, not the right-clicked row. It inserts a blank row
            ' there and then fills it cell by cell from the copied row.
            PasteRowIndex = dgv_PreviewData.CurrentRow.Index
            dgv_PreviewData.Rows.Insert(PasteRowIndex)
            ' The insert shifts the source row down when it sat at or below the paste point. For
            ' example, copying row 5 and pasting at row 2 moves the source to row 6. The stored
            ' index is updated, so a second paste still finds it.
            If CopyRowIndex >= PasteRowIndex Then CopyRowIndex += 1
            For i = 0 To dgv_PreviewData.ColumnCount - 1
                dgv_PreviewData.Rows(PasteRowIndex).Cells(i).Value = dgv_PreviewData.Rows(CopyRowIndex).Cells(i).Value
            Next
        Catch ex As Exception

        End Try

    End Sub


    Private Sub CreateLedgerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateLedgerToolStripMenuItem.Click
        ' Led_Name of every row is captured before the dialog, so the values can be written back
        ' after LoadLedgers.
        Dim GetIndexForLedgerName As List(Of Object) = New List(Of Object)()
        Try
            ' If there is no Led_Name column, the exception is swallowed, the list stays empty,
            ' and nothing is restored later.
            GetIndexForLedgerName = dgv_PreviewData.Rows.Cast(Of DataGridViewRow)().
                    Select(Function(row) row.Cells("Led_Name").Value).ToList()
        Catch ex As Exception

        End Try
        Dim F As New Frm_AlterLedgersNew
        F.Text = "Create Ledgers"
        F.Type = "Create"
        F.Grp_ImportTo.Enabled = True
        F.ShowDialog()
        F.Dispose()
        ' LoadLedgers runs after the dialog closes. The saved names are then written back by row
        ' position.
        LoadLedgers()
        Try
            For i As Integer = 0 To GetIndexForLedgerName.Count - 1
                ' Each row has its own Try, so a Nothing value (whose ToString throws) or a
                ' rejected value skips only that row.
                Try
                    dgv_PreviewData.Rows(i).Cells("Led_Name").Value = GetIndexForLedgerName(i).ToString()
                Catch ex As Exception

                End Try
            Next

        Catch ex As Exception

        End Try
        Try
            ' After the restore, the current row receives CreatedLedgerNameBank, replacing the
            ' name just written back there. This is skipped silently when there is no current
            ' cell.
            dgv_PreviewData.Rows(dgv_PreviewData.CurrentCell.RowIndex).Cells("Led_Name").Value = CreatedLedgerNameBank
        Catch ex As Exception

        End Try
    End Sub


    Private Sub ViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewToolStripMenuItem.Click
        ' The same services voucher view, with the same settings, as the View button.
        btn_View_Click(sender, e)
    End Sub

    Private Sub btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            ' Any exception ends the loop and is swallowed, so rows already removed stay removed.
            For Each row As DataGridViewRow In dgv_PreviewData.SelectedRows
                dgv_PreviewData.Rows.Remove(row)
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Has the same effect as answering Yes to the double-click prompt, without asking, and shows a
    ''' hint about the right-click menu instead.
    ''' </summary>
    Private Sub Btn_EditData_Click(sender As Object, e As EventArgs) Handles Btn_EditData.Click
        If editModeOn = False Then
            editModeOn = True
            dgv_PreviewData.ReadOnly = False
            MessageBox.Show("The data in the table can be edited now(Right click to insert/delete/copy/paste rows).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The view form receives this same grid object and the current row index, and lastViewedIndex
    ''' records that row. The CC, BW and inventory flags are only ever set True, so otherwise the
    ''' view form keeps its own defaults. With no current row the exception is swallowed and no view
    ''' opens.
    ''' </summary>
    Private Sub btn_View_Click(sender As Object, e As EventArgs) Handles btn_View.Click
#Region "Bank View along with cost centres and bill wise voucher data"
        Try

            Dim FSVF As New Frm_ServicesVchFormView()
            FSVF.BankName = BankName
            If rb_LoadTallyData.Checked = True Then
                FSVF.TallyDataConn = True
            Else
                FSVF.TallyDataConn = False
            End If
            lastViewedIndex = dgv_PreviewData.CurrentRow.Index
            FSVF.dgv_SalesVchData = dgv_PreviewData
            FSVF.Indx = dgv_PreviewData.CurrentRow.Index
            If CCAvailable = True Then
                FSVF.CCAvailable = True
            End If
            If BWAvailable = True Then
                FSVF.BWAvailable = True
            End If
            If InventoriesAvailable = True Then
                FSVF.InvAvailable = True
            End If
            FSVF.ShowDialog()
            FSVF.Dispose()
        Catch ex As Exception

        End Try
#End Region

    End Sub
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        ' On Cancel, SelectedPath keeps its previous value, so the text box and savePAth keep the
        ' last chosen folder.
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub


    ''' <summary>
    ''' There are three paths: write into the current workbook; create, save and fill a new .xlsx
    ''' file; or write the sheet and post it to the accounting program. After all three, the
    ''' Services_C sheet is deleted, and the Finally block restores Excel's alerts and screen
    ''' updating, even after an Exit Sub.
    ''' </summary>
    Private Sub btn_Edit_Click_1(sender As Object, e As EventArgs) Handles btn_Edit.Click
        Try
            If RB_Excelsheet.Checked = True Then
                If rb_CurrentWorkbook.Checked = True Then
                    AddDataToExcel()
                    EndPrb()
                    ' Answering No leaves the form open.
                    If MessageBox.Show("Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        closeform = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                    End If
                Else

                    If txt_FolderPath.Text = "" Then
                        MessageBox.Show("Please select the folder path to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                    If txt_FileName.Text = "" Then
                        MessageBox.Show("Please enter the file name to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' Alerts and screen updating are switched back on when this handler finishes.
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim fileName = txt_FileName.Text
                    ' Every character that is not an ASCII letter or digit is dropped, so "Bank
                    ' Jan-2024.v2" becomes "BankJan2024v2".
                    newFileName = Regex.Replace(fileName, "[^A-Za-z0-9]", "")
                    Dim saveFilePath As String = txt_FolderPath.Text & "\" & newFileName & ".xlsx"

                    ' The check runs before any workbook is created, so nothing is written when
                    ' the name is taken.
                    If File.Exists(saveFilePath) Then
                        MessageBox.Show("The file name already exists in the selected path. Please select a different file name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If


                    ' The new workbook is saved empty at the chosen path and is the active
                    ' workbook when AddDataToExcel runs.
                    Globals.ThisAddIn.Application.Workbooks.Add()
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(saveFilePath)

                    AddDataToExcel()
                    EndPrb()
                    If MessageBox.Show("Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        closeform = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                    End If

                End If

            Else
                AddDataToExcel()
                ' The post reads the active sheet's name, so it depends on AddDataToExcel leaving
                ' the written sheet active.
                ImportAccVouchers_NEw()
                EndPrb()
                Me.Close()
            End If
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' With alerts off, Excel deletes the sheet without a confirmation prompt. If the
                ' sheet is missing, the error is ignored.
                Globals.ThisAddIn.Application.Sheets("Services_C").Delete()
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any other error is shown to the user, and Excel settings are still restored in
            ' Finally.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub
    ''' <summary>Imports the voucher sheet just written (the active sheet) into the accounting program.</summary>
    Private Sub ImportAccVouchers_NEw()
        ' ActiveSheet is typed as Object, so Name is resolved late, at run time.
        AccountingVoucherSheets.PostAccountingVoucherSheet(Globals.ThisAddIn.Application.ActiveSheet.Name)
    End Sub

End Class
