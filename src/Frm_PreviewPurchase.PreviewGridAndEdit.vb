' Checks the purchase voucher rows in dgv_PreviewData against Tally, lets the user edit them, and
' sends them to Excel or imports them into the accounting program. The Tally radio-button handler
' reads the Led_Name and VchType values into lists, lets the column helpers rebuild those columns,
' then writes the values back, marking unmatched cells red (#ffc0c0). Edit mode (editModeOn) must
' be on before the right-click menu works, and the menu stores the clicked row in rindex for the
' insert and delete items. Export paths call AddDataToExcel first, then optionally post the active
' sheet.
Imports System.IO

Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json.Linq
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Office.Interop
Imports PRISAREX_PF

Partial Public Class Frm_PreviewPurchase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on both check and uncheck, so the Else branch below handles leaving Tally mode. Each
    ''' return path calls EndPrb to close the progress display opened on the next line.
    ''' </summary>
    Private Sub rb_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles rb_LoadTallyData.CheckedChanged
        processThread.Show("Loading...Please wait")
        Dim ledgerNamesList As New List(Of String)
        Dim ledgerList As New List(Of Object)
        Dim vchtypeList As List(Of Object)
        Try
            ' If the grid has no Led_Name column, the lookup throws and ledgerList stays empty, so
            ' every later loop over it does nothing.
            ledgerList = dgv_PreviewData.Rows.Cast(Of DataGridViewRow)() _
                        .Select(Function(row) row.Cells("Led_Name").Value) _
                        .ToList()
        Catch ex As Exception
        End Try
        ' Starts as an empty list so a missing VchType column below still leaves a usable,
        ' zero-length list.
        vchtypeList = New List(Of Object)()
        Try
            vchtypeList = dgv_PreviewData.Rows.Cast(Of DataGridViewRow)() _
                        .Select(Function(row) row.Cells("VchType").Value) _
                        .ToList()
        Catch ex As Exception
        End Try
        Dim availableLedgers As Integer = 0
        Dim notavailableLedgers As Integer = 0
        Dim availableVochTypes As Integer = 0
        Dim notavailableVochTypes As Integer = 0
        ' The checked branch validates against Tally; the unchecked branch only rebuilds plain
        ' columns and restores the captured values.
        If rb_LoadTallyData.Checked = True Then
            Try
                CheckIfTallyOpen()
                ' When Tally is not reachable, the form switches to manual mode and skips all
                ' validation in this branch.
                If TallyNtOpen = "Yes" Then
                    rb_Manual.Checked = True
                Else
                    LoadVoucherTypes()
                    For VTs As Integer = 0 To vchtypeList.Count - 1
                        Try
                            ' Voucher types need an exact, case-sensitive match, unlike ledgers
                            ' below. A row with an empty VchType makes ToString throw; the per-row
                            ' Catch then leaves that row uncounted and uncoloured.
                            If ListofVoucherTypes.Contains(vchtypeList(VTs).ToString) Then
                                availableVochTypes = availableVochTypes + 1
                                ' White clears any red mark left by an earlier check of the same
                                ' row.
                                dgv_PreviewData.Rows(VTs).Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffffff")
                                NoreloadVoucherTypes = False
                            Else
                                notavailableVochTypes = notavailableVochTypes + 1
                                dgv_PreviewData.Rows(VTs).Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(VTs).Cells("VchType").ToolTipText = "Ledger Not available in Tally."
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    ' Any missing voucher type stops here, before ledgers are checked, leaving the
                    ' red marks visible and showing the create-ledger controls.
                    If notavailableVochTypes > 0 Then
                        MessageBox.Show("The Voucher Types which are highlighted are not available in Tally.Please create the Voucher types in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                        NoreloadVoucherTypes = True
                        rb_Manual.Checked = True
                        grp_CreateLedgers.Visible = True
                        btn_CreateLedgers.Visible = True
                        EndPrb()
                        Exit Sub
                    Else
                        ' Row VTs of the grid matches item VTs of the list because the list was
                        ' built from Rows in order, so values go back to their own rows.
                        AddVoucherTypesCol()
                        Try
                            For VTs As Integer = 0 To vchtypeList.Count - 1
                                Try
                                    dgv_PreviewData.Rows(VTs).Cells("VchType").Value = vchtypeList(VTs).ToString
                                Catch ex As Exception
                                End Try
                            Next
                        Catch ex As Exception
                        End Try
                        btn_CreateLedgers.Visible = True
                        LoadLedgers()
                        ' Ledgers match on a lowercased, trimmed name. For example, "  Cash "
                        ' becomes "cash"; if that sits at index 3 of listOfledgerstoTest,
                        ' ListofLedgers(3) supplies the Tally spelling. This relies on the two
                        ' lists being in the same order.
                        For Items As Integer = 0 To ledgerList.Count - 1
                            Try
                                If listOfledgerstoTest.Contains(LCase(Trim(ledgerList(Items).ToString))) Then
                                    availableLedgers = availableLedgers + 1
                                    dgv_PreviewData.Rows(Items).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffffff")
                                    Try
                                        Dim selectedIndex As Integer = listOfledgerstoTest.IndexOf(LCase(Trim(ledgerList(Items).ToString)))
                                        Dim tallyName As String = ListofLedgers(selectedIndex).ToString()
                                        ' Only the captured list is changed here; the grid gets
                                        ' the Tally spelling in the write-back loop after the
                                        ' branches.
                                        ledgerList(Items) = tallyName
                                    Catch ex As Exception
                                    End Try
                                Else
                                    notavailableLedgers = notavailableLedgers + 1
                                    dgv_PreviewData.Rows(Items).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                    dgv_PreviewData.Rows(Items).Cells("Led_Name").ToolTipText = "Ledger Not available in Tally."
                                End If
                            Catch ex As Exception

                            End Try

                        Next
                        ' With any unmatched ledger, the sub exits before the write-back, so the
                        ' grid keeps the user's spellings and no ledger column is added.
                        If notavailableLedgers > 0 Then
                            MessageBox.Show("The LedgerNames which are highlighted are not available in Tally.Please create the ledgers in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                            Noreloadledgers = True
                            rb_Manual.Checked = True
                            grp_CreateLedgers.Visible = True
                            btn_CreateLedgers.Visible = True
                            EndPrb()
                            Exit Sub

                        Else
                            addLedgcolumn()

                        End If
                    End If
                End If
            Catch ex As Exception
                ' An error anywhere in the checked branch restores Excel screen updating and falls
                ' through to the write-back and column reordering below.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        Else
            ' Leaving Tally mode replaces the VchType column only while NoreloadVoucherTypes is
            ' False; in both cases the captured voucher types are written back afterwards.
            If NoreloadVoucherTypes = True Then
                EndPrb()
            Else
                EndPrb()
                VoucherColforExcel()
            End If
            Try
                For VTs As Integer = 0 To vchtypeList.Count - 1
                    Try
                        dgv_PreviewData.Rows(VTs).Cells("VchType").Value = vchtypeList(VTs).ToString
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
            ' While Noreloadledgers is True, the sub ends here without restoring ledger names or
            ' reordering columns.
            If Noreloadledgers = True Then
                EndPrb()
                Exit Sub
            Else
                EndPrb()
                LedgerColforExcel()

            End If
        End If
        Try
            For Items As Integer = 0 To ledgerList.Count - 1
                Try
                    dgv_PreviewData.Rows(Items).Cells("Led_Name").Value = ledgerList(Items).ToString
                Catch ex As Exception
                End Try

            Next
        Catch ex As Exception
        End Try
        ' Display indexes are zero-based, so Led_Name shows as the third column and VchType as the
        ' fourth.
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3
        EndPrb()
    End Sub

    ''' <summary>
    ''' Replaces VchType with a plain, unsortable text column with a red header. Removing the old
    ''' column drops its values, which is why the caller writes them back afterwards.
    ''' </summary>
    Sub VoucherColforExcel()
        Dim Index As Integer = 0
        Try
            ' A negative index means there is no Led_Name column. VchType then goes to position 2;
            ' otherwise it goes to 3, next to Led_Name at display index 2.
            Dim columnIndex As Integer = dgv_PreviewData.Columns.IndexOf(dgv_PreviewData.Columns("Led_Name"))
            If columnIndex < 0 Then
                Index = 2
            Else
                Index = 3
            End If
        Catch ex As Exception
        End Try
        Try
            ' Removing a column that does not exist throws; the Catch lets the new column still be
            ' inserted.
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception
        End Try
        Dim Coln1 As New DataGridViewTextBoxColumn()
        Coln1.HeaderText = "VchType"
        Coln1.Name = "VchType"
        dgv_PreviewData.Columns.Insert(Index, Coln1)
        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = Index
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable

        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' Opens the create-ledger form modally. Unlike the right-click version, it does not reload the
    ''' ledger lists afterwards.
    ''' </summary>
    Private Sub btn_CreateLedgers_Click(sender As Object, e As EventArgs) Handles btn_CreateLedgers.Click
        Dim FRM_CreateLed = New Frm_AlterLedgersNew()
        FRM_CreateLed.Text = "Create Ledgers"
        FRM_CreateLed.Type = "Create"
        FRM_CreateLed.Grp_ImportTo.Enabled = True
        FRM_CreateLed.ShowDialog()
    End Sub

    ''' <summary>
    ''' Only in edit mode: a red-marked cell turns white as soon as editing starts.
    ''' FromHtml("#ffc0c0") gives R=255, G=192, B=192, which X2 formats as "#FFC0C0", so the
    ''' uppercase comparison matches. The column comes from CurrentCell, not from e.
    ''' </summary>
    Private Sub dgv_PreviewData_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgv_PreviewData.CellBeginEdit
        If editModeOn = True Then
            Dim colindx As Integer = dgv_PreviewData.CurrentCell.ColumnIndex
            Dim currentColor As Color = dgv_PreviewData.Rows(e.RowIndex).Cells(colindx).Style.BackColor
            Dim hexColor As String = String.Format("#{0:X2}{1:X2}{2:X2}", currentColor.R, currentColor.G, currentColor.B)
            If hexColor = "#FFC0C0" Then
                dgv_PreviewData.Rows(e.RowIndex).Cells(colindx).Style.BackColor = Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks only while edit mode is off. Btn_EditData turns it on without asking.
    ''' </summary>
    Private Sub dgv_PreviewData_DoubleClick(sender As Object, e As EventArgs) Handles dgv_PreviewData.DoubleClick
        If editModeOn = False Then
            If MessageBox.Show("Do you want to edit the data?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                editModeOn = True
                dgv_PreviewData.ReadOnly = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Right-clicks are ignored outside edit mode. A click on no row (negative index) keeps the
    ''' previous rindex and menu assignment. The fifth menu item is shown only while Tally mode is
    ''' checked.
    ''' </summary>
    Private Sub dgv_PreviewData_MouseDown(sender As Object, e As MouseEventArgs) Handles dgv_PreviewData.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right And editModeOn = True Then
            rindex = dgv_PreviewData.HitTest(e.X, e.Y).RowIndex
            If Not rindex < 0 Then
                dgv_PreviewData.ContextMenuStrip = cms_InsertRow
            End If
            If rb_LoadTallyData.Checked = False Then
                cms_InsertRow.Items.Item(4).Visible = False
            Else
                cms_InsertRow.Items.Item(4).Visible = True
            End If
        End If
    End Sub

    Private Sub tsm_InsertRowMenu_Click(sender As Object, e As EventArgs) Handles tsm_InsertRowMenu.Click
        Try
            ' Inserts at the right-clicked row, pushing that row down. Failures, such as an
            ' invalid rindex, are ignored.
            dgv_PreviewData.Rows.Insert(rindex)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DeleteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteRowToolStripMenuItem.Click
        Try
            ' Deletes the right-clicked row, not the current row; a failed removal is ignored.
            dgv_PreviewData.Rows.RemoveAt(rindex)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CopyRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyRowToolStripMenuItem.Click
        Try
            ' Only the row index is stored, so paste copies whatever the source row holds at paste
            ' time.
            CopyRowIndex = dgv_PreviewData.CurrentRow.Index
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inserting above or at the source row shifts it down by one, so the stored index is adjusted.
    ''' For example, copy row 5 and paste at row 2: a blank row 2 is inserted, the source becomes
    ''' row 6, and CopyRowIndex becomes 6. The adjusted value stays stored, so a later paste still
    ''' finds the same source.
    ''' </summary>
    Private Sub PasteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteRowToolStripMenuItem.Click
        Try
            PasteRowIndex = dgv_PreviewData.CurrentRow.Index
            dgv_PreviewData.Rows.Insert(PasteRowIndex)
            If CopyRowIndex >= PasteRowIndex Then
                CopyRowIndex = CopyRowIndex + 1
            End If
            ' Copies every column by position, including the VchType and Led_Name cells.
            For i As Integer = 0 To dgv_PreviewData.ColumnCount - 1
                dgv_PreviewData.Rows(PasteRowIndex).Cells(i).Value = dgv_PreviewData.Rows(CopyRowIndex).Cells(i).Value
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Captures ledger names before the dialog, reloads the Tally ledger lists after it, and writes
    ''' the captured names back. It then replaces the current row's Led_Name with
    ''' CreatedLedgerNameBank, so that row alone gets the newly created name.
    ''' </summary>
    Private Sub CreateLedgerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateLedgerToolStripMenuItem.Click
        Dim ledgerList As New List(Of Object)
        Try
            ledgerList = dgv_PreviewData.Rows.Cast(Of DataGridViewRow)() _
                        .Select(Function(row) row.Cells("Led_Name").Value) _
                        .ToList()
        Catch ex As Exception
        End Try

        Dim Frmledgers As Frm_AlterLedgersNew = New Frm_AlterLedgersNew()
        Frmledgers.Text = "Create Ledgers"
        Frmledgers.Type = "Create"
        Frmledgers.Grp_ImportTo.Enabled = True
        Frmledgers.ShowDialog()
        LoadLedgers()

        Try
            For Items As Integer = 0 To ledgerList.Count - 1
                Try
                    dgv_PreviewData.Rows(Items).Cells("Led_Name").Value = ledgerList(Items).ToString
                Catch ex As Exception
                End Try

            Next
        Catch ex As Exception
        End Try

        Try
            dgv_PreviewData.Rows(dgv_PreviewData.CurrentCell.RowIndex).Cells("Led_Name").Value = CreatedLedgerNameBank
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewToolStripMenuItem.Click
        ' The same purchase voucher view, with the same settings, as the View button.
        btn_View_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Removes every selected row; any error during removal is swallowed.
    ''' </summary>
    Private Sub btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            Dim row As DataGridViewRow
            For Each row In dgv_PreviewData.SelectedRows
                dgv_PreviewData.Rows.Remove(row)
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Turns edit mode on without the confirmation the double-click asks for, and explains the
    ''' right-click options once.
    ''' </summary>
    Private Sub Btn_EditData_Click(sender As Object, e As EventArgs) Handles Btn_EditData.Click
        If editModeOn = False Then
            editModeOn = True
            dgv_PreviewData.ReadOnly = False
            MessageBox.Show("The data in the table can be edited now(Right click to insert/delete/copy/paste rows).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If
    End Sub

    ''' <summary>
    ''' The view form gets this grid object itself plus the current row index, which is also stored
    ''' in lastViewedIndex. The CC, BW and inventory flags are only ever set to True, never to
    ''' False. With no current row, the exception is caught and no form opens.
    ''' </summary>
    Private Sub btn_View_Click(sender As Object, e As EventArgs) Handles btn_View.Click
        Try
            Dim Frm_pv = New Frm_PurchaseVchFormView()
            Frm_pv.BankName = BankName
            If rb_LoadTallyData.Checked = True Then
                Frm_pv.TallyDataConn = True
            Else
                Frm_pv.TallyDataConn = False
            End If
            lastViewedIndex = dgv_PreviewData.CurrentRow.Index
            Frm_pv.dgv_SalesVchData = dgv_PreviewData
            Frm_pv.Indx = dgv_PreviewData.CurrentRow.Index
            If CCAvailable = True Then
                Frm_pv.CCAvailable = True
            End If
            If BWAvailable = True Then
                Frm_pv.BWAvailable = True
            End If
            If InventoriesAvailable = True Then
                Frm_pv.InvAvailable = True
            End If
            Frm_pv.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' If the dialog is cancelled, SelectedPath keeps its previous value, which is copied into both
    ''' the text box and savePAth.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub

    ''' <summary>
    ''' There are three paths: write into the current workbook; write into a new .xlsx file; or
    ''' write and then import the active sheet into the accounting program and close the form.
    ''' </summary>
    Private Sub btn_Edit_Click_1(sender As Object, e As EventArgs) Handles btn_Edit.Click
        Try
            If RB_Excelsheet.Checked = True Then
                If rb_CurrentWB.Checked = True Then
                    AddDataToExcel()
                    EndPrb()
                    Dim strn As DialogResult = MessageBox.Show("Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If strn = Windows.Forms.DialogResult.Yes Then
                        closeform = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                    End If
                Else
                    ' These checks exit before alerts and screen updating are turned off, so
                    ' nothing needs restoring.
                    If txt_FolderPath.Text = "" Then
                        MessageBox.Show("Please select the folder path to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    If txt_FileName.Text = "" Then
                        MessageBox.Show("Please enter the file name to save the file.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim sortname As String = txt_FileName.Text
                    ' Everything except ASCII letters and digits is stripped. For example,
                    ' "Purchases - Q1" becomes "PurchasesQ1", while a name made only of symbols
                    ' leaves just ".xlsx".
                    newFileName = Regex.Replace(sortname, "[^A-Za-z0-9]", "")
                    Dim str As String = txt_FolderPath.Text + "\" + newFileName + ".xlsx"
                    ' An existing file is refused rather than overwritten, and Excel settings are
                    ' restored before leaving.
                    If File.Exists(str) = True Then
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("The file name already exists in the selected path. Please select a different file name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' The new workbook becomes active and is saved to str before AddDataToExcel
                    ' runs.
                    Globals.ThisAddIn.Application.Workbooks.Add()
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(str)
                    AddDataToExcel()
                    EndPrb()
                    Dim strn As DialogResult = MessageBox.Show("Data has been exported to excel. Do yo want to open the file?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If strn = Windows.Forms.DialogResult.Yes Then
                        closeform = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Me.Close()
                    End If
                End If

            Else
                ' The data is written out first, because the import reads the active sheet's name.
                AddDataToExcel()
                ImportAccVouchers_NEw()
                EndPrb()
                Me.Close()
            End If
        Catch ex As Exception
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs after every branch, including an early Exit Sub? No; it runs after the Try block
        ' completes or its Catch reports an exception, even once Me.Close has been called.
        ' RemoveEmptyColumns turns alerts and screen updating off, so they are turned back on here.
        RemoveEmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Writes the grid into a new workbook under the user's BankStatements folder, then validates
    ''' all voucher types on sheetnameSaved. Any failure, such as a missing folder at SaveAs, is
    ''' shown to the user after EndPrb.
    ''' </summary>
    Protected Sub ValidateOtherData_New()
        Try
            Dim PathofFolder As String = FolderBrowserDialog1.SelectedPath
            processThread.Show("Validating data with tally...Please wait")
            Dim sortname As String = Regex.Replace(BankName, "[^A-Za-z0-9]", "")
            ' BankName is stripped to letters and digits. For example, "State Bank" gives
            ' "StateBank_Validated_", followed by the day, month, year, hour, minute and second,
            ' and ".xlsx".
            newFileName = sortname + "_Validated_" + DateTime.Now.ToString("dd_MMM_yyyy_HH_mm_ss") + ".xlsx"

            str = pfFolderPath + "\PRISAREX\T_CAAT\" + Environment.UserName + "\BankStatements\" + newFileName
            Globals.ThisAddIn.Application.Workbooks.Add()
            Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs(str)
            AddDataToExcel()

            ' Both validation filters are set to every voucher type, and bankstatementformat is
            ' set, before ValidateAccountingVouchers is called.
            Validate_VchType = "All VchType"
            Inv_Validate_VchType = "All VchType"
            bankstatementformat = True
            ValidateAccountingVouchers(sheetnameSaved)
            EndPrb()
        Catch ex As Exception
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Imports the voucher sheet just written (the active sheet) into the accounting program.</summary>
    Private Sub ImportAccVouchers_NEw()
        AccountingVoucherSheets.PostAccountingVoucherSheet(Globals.ThisAddIn.Application.ActiveSheet.Name)
    End Sub

End Class
