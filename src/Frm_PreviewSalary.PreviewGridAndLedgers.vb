' Shows imported salary rows in dgv_PreviewData, decides which columns appear, and lets the user
' edit rows and match the Led_Name column against ledger names read over ODBC. LoadLedgers fills
' two parallel lists, one in original case and one in lower case. rb_LoadTallyData_CheckedChanged
' uses them to test each row's ledger name, highlight the missing ones and restore exact casing.
' It then calls addLedgcolumn to swap in a combo column, or LedgerColforExcel to swap in a plain
' text column. Replacing the column drops its cell values, so the handlers snapshot Led_Name
' values first and write them back by row position. Row editing and the right-click menu, with the
' shared rindex and CopyRowIndex fields, only take effect after editModeOn is set.
Imports Microsoft.Office.Interop
Imports System.Data.Odbc
Imports WINCER_PF

Partial Public Class Frm_PreviewSalary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Puts the host application's alert and screen-update settings back on whichever path closes
    ''' the form, including the title-bar close button, not only btn_Close.
    ''' </summary>
    Private Sub Frm_PreviewSalary_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Frm_PreviewSalary_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The grid starts read-only; only a double-click confirmation or Btn_EditData makes it
        ' editable.
        dgv_PreviewData.ReadOnly = True
        MakeColumnsVisibleBasedOnCountOfValues()
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Shows a column when at least one row has non-empty text in it, with exceptions by name. GST
    ''' registration-type columns stay hidden unless GlobalVariable1.GSTRegistrationType is set.
    ''' Empty cost-centre columns are hidden when CCAvailable is false, and bill-wise columns are
    ''' shown whenever BWAvailable is true. An empty column outside these groups keeps whatever
    ''' visibility it already had; it is not hidden here.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try
            Dim cnt As Integer = dgv_PreviewData.Columns.Count - 1
            Dim i As Integer
            For i = 0 To cnt
                Dim colName As String = dgv_PreviewData.Columns(i).Name()
                Dim CountOfValues As Integer = 0
                Dim colIndex As Integer = i
                Try
                    ' A null cell counts as empty through the If fallback; Count runs the query at
                    ' once, using the column index copied into colIndex. For example, a column
                    ' with 3 filled cells out of 10 rows gives CountOfValues = 3, which makes it
                    ' visible.
                    CountOfValues = (From row As DataGridViewRow In dgv_PreviewData.Rows Where CStr(If(row.Cells(colIndex).Value, "")) <> "").Count
                Catch ex As Exception
                    If (CCAvailable) Then
                        If CountOfValues > 0 And (dgv_PreviewData.Columns(i).Name = "CostCategory" Or dgv_PreviewData.Columns(i).Name = "CostCentre" Or dgv_PreviewData.Columns(i).Name = "CC_Debit" Or dgv_PreviewData.Columns(i).Name = "CC_Credit") Then
                            dgv_PreviewData.Columns(i).Visible = True
                        End If
                    End If
                    If (BWAvailable) Then
                        If (dgv_PreviewData.Columns(i).Name = "BillType" Or dgv_PreviewData.Columns(i).Name = "RefName" Or dgv_PreviewData.Columns(i).Name = "BWDebit" Or dgv_PreviewData.Columns(i).Name = "BWCredit" Or dgv_PreviewData.Columns(i).Name = "CreditPeriod") Then
                            dgv_PreviewData.Columns(i).Visible = True
                        End If
                    End If
                End Try
                ' Continue For skips the Visible = True at the end of this branch, so a filled GST
                ' column stays hidden when the flag is off.
                If CountOfValues > 0 Then
                    If colName = "GST Registration Type" Or colName = "GSTRegistrationType" Or colName = "GSTRegisterationType" Then
                        If GlobalVariable1.GSTRegistrationType = False Then
                            dgv_PreviewData.Columns(i).Visible = False
                            Continue For
                        End If
                    End If
                    dgv_PreviewData.Columns(i).Visible = True
                Else
                    If CCAvailable Then
                        If CountOfValues > 0 And (dgv_PreviewData.Columns(i).Name = "CostCategory" Or dgv_PreviewData.Columns(i).Name = "CostCentre" Or dgv_PreviewData.Columns(i).Name = "CC_Debit" Or dgv_PreviewData.Columns(i).Name = "CC_Credit") Then
                            dgv_PreviewData.Columns(i).Visible = True
                        End If
                    Else
                        Try
                            If (colName = "CostCategory" Or colName = "CostCentre" Or colName = "CC_Debit" Or colName = "CC_Credit") Then
                                dgv_PreviewData.Columns(i).Visible = False
                                Continue For
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    If BWAvailable Then
                        If (dgv_PreviewData.Columns(i).Name = "BillType" Or dgv_PreviewData.Columns(i).Name = "RefName" Or dgv_PreviewData.Columns(i).Name = "BWDebit" Or dgv_PreviewData.Columns(i).Name = "BWCredit" Or dgv_PreviewData.Columns(i).Name = "CreditPeriod") Then
                            dgv_PreviewData.Columns(i).Visible = True
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Clears and refills both lists on every call, so reloading after ledger creation gives no
    ''' duplicates. Index k in ListofLedgers and index k in listOfledgerstoTest always hold the same
    ''' ledger, in original and lower case. The connection is always disposed, even if reading
    ''' fails.
    ''' </summary>
    Public Sub LoadLedgers()
        ListofLedgers.Clear()
        listOfledgerstoTest.Clear()
        Dim myConnection As OdbcConnection = Nothing
        ' Picks the DSN by process bitness: 4-byte pointers mean a 32-bit process, 8-byte pointers
        ' a 64-bit one.
        If IntPtr.Size = 4 Then
            myConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            myConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        ' The ledger names come back sorted by name, and that order fixes the index shared by the
        ' two lists.
        Dim strSQL As String = "Select $Name from Ledger order by $Name"
        Dim myOdbcCommand As New OdbcCommand(strSQL)
        myConnection.Open()
        Try
            myOdbcCommand.Connection = myConnection
            Using sdrow As OdbcDataReader = myOdbcCommand.ExecuteReader
                While sdrow.Read
                    ListofLedgers.Add(sdrow.Item(0).ToString)
                    listOfledgerstoTest.Add(LCase(sdrow.Item(0).ToString))
                End While
            End Using
        Finally
            myOdbcCommand.Dispose()
            myConnection.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Swaps Led_Name for a combo column listing the distinct ledger names, at position 2 in both
    ''' collection and display order. A combo cell only accepts values found in its item list. That
    ''' is why the caller restores exact casing from ListofLedgers before writing the snapshot back.
    ''' </summary>
    Protected Sub addLedgcolumn()
        Try
            ' Removing by name throws when the column is absent; that case is swallowed so the
            ' method also works on first use.
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception

        End Try
        Dim LedgCol As New DataGridViewComboBoxColumn()
        LedgCol.HeaderText = "LedgerName"
        LedgCol.Name = "Led_Name"
        Dim List_Ledg As New List(Of String)
        List_Ledg.AddRange(ListofLedgers.Distinct)
        For ii As Integer = 0 To List_Ledg.Count - 1
            LedgCol.Items.AddRange(List_Ledg(ii))
        Next
        dgv_PreviewData.Columns.Insert(2, LedgCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
    End Sub
    ''' <summary>
    ''' Same placement and header styling as addLedgcolumn, but as a free-text column. Any value can
    ''' be kept, so no ledger list is needed.
    ''' </summary>
    Public Sub LedgerColforExcel()
        Dim LedgCol As New DataGridViewTextBoxColumn
        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try
        LedgCol.HeaderText = "LedgerName"
        LedgCol.Name = "Led_Name"
        dgv_PreviewData.Columns.Insert(2, LedgCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
    End Sub
    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click
        ' Clears GlobalVariable1.closeform only after the user confirms; on No the form stays open
        ' untouched.
        If MessageBox.Show("This will close the form without saving the data. Do you want to close?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            GlobalVariable1.closeform = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
        End If
    End Sub
    Private Sub rb_Manual_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Manual.CheckedChanged
        If rb_Manual.Checked Then
            grp_CreateLedgers.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Runs on both check and uncheck, so both branches end by calling GlobalVariable1.EndPrb to
    ''' close the progress display started here. The Led_Name snapshot is taken before any column
    ''' swap. If the column does not exist yet, List_Ledg stays empty and nothing is written back
    ''' later.
    ''' </summary>
    Private Sub rb_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles rb_LoadTallyData.CheckedChanged
        processThread.Show("Loading...Please wait")

        Dim Ledgers As New List(Of String)
        Dim List_Ledg As List(Of Object) = New List(Of Object)
        Try
            List_Ledg = (From row As DataGridViewRow In dgv_PreviewData.Rows Select row.Cells("Led_Name").Value).ToList()
        Catch ex As Exception
        End Try
        Dim Count_Ledger_Avail As Integer = 0
        Dim Count_Ledger_NotAvail As Integer = 0
        If rb_LoadTallyData.Checked Then
            Try
                GlobalVariable1.CheckIfTallyOpen()
                ' When the ledger source is not open, the handler switches to manual and still
                ' falls through to the write-back and EndPrb below.
                If GlobalVariable1.TallyNtOpen = "Yes" Then
                    rb_Manual.Checked = True
                Else
                    btn_CreateLedgers.Visible = True
                    LoadLedgers()
                    For i As Integer = 0 To List_Ledg.Count - 1
                        Try
                            ' The name is trimmed and lower-cased before lookup, so " Salary
                            ' Payable " matches a ledger stored as "salary payable".
                            If (listOfledgerstoTest.Contains(LCase(Trim(List_Ledg(i).ToString)))) Then
                                Count_Ledger_Avail += 1
                                dgv_PreviewData.Rows(i).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffffff")
                                Try
                                    ' The lower-case list gives the index, and the original list
                                    ' gives the stored spelling. If a row says "bank a/c" and
                                    ' ledger k is "Bank A/c", the snapshot entry becomes "Bank
                                    ' A/c".
                                    Dim index As Integer = listOfledgerstoTest.IndexOf(LCase(Trim(List_Ledg(i).ToString)))
                                    Dim ActualLedgName As String = ListofLedgers(index).ToString
                                    List_Ledg(i) = ActualLedgName
                                Catch ex As Exception

                                End Try
                            Else
                                Count_Ledger_NotAvail += 1
                                dgv_PreviewData.Rows(i).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(i).Cells("Led_Name").ToolTipText = "Ledger Not available in Tally."
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' If even one name is missing, the handler exits before the column swap and
                    ' write-back. The existing column and its highlighted cells stay as they are,
                    ' and Noreloadledgers makes a later uncheck leave them alone as well.
                    If Count_Ledger_NotAvail > 0 Then
                        MessageBox.Show("The LedgerNames which are highlighted are not available in Tally.Please create the ledgers in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                        Noreloadledgers = True
                        rb_Manual.Checked = True
                        grp_CreateLedgers.Visible = True
                        btn_CreateLedgers.Visible = True
                        GlobalVariable1.EndPrb()
                        Exit Sub
                    Else
                        Noreloadledgers = False
                        addLedgcolumn()
                    End If
                End If
            Catch ex As Exception
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("The ledgers could not be loaded from Tally: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                rb_Manual.Checked = True
            End Try
        Else

            ' Noreloadledgers true means the missing-ledger path already ran, so the current
            ' column and its highlights are kept rather than replaced with a text column.
            If Noreloadledgers Then
                GlobalVariable1.EndPrb()
                Exit Sub
            Else
                GlobalVariable1.EndPrb()
                LedgerColforExcel()
            End If
        End If
        ' Writes the snapshot back by row index into whichever Led_Name column now exists. Rows
        ' that fail, such as the grid's new-row placeholder, are skipped one at a time.
        Try
            For i As Integer = 0 To List_Ledg.Count - 1
                Try
                    dgv_PreviewData.Rows(i).Cells("Led_Name").Value = List_Ledg(i).ToString
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        GlobalVariable1.EndPrb()
    End Sub

    Private Sub btn_CreateLedgers_Click(sender As Object, e As EventArgs) Handles btn_CreateLedgers.Click
        Dim frmcreateLed As New Frm_AlterLedgersNew()
        frmcreateLed.Text = "Create Ledgers"
        frmcreateLed.Type = "Create"
        frmcreateLed.Grp_ImportTo.Enabled = True
        frmcreateLed.ShowDialog()
    End Sub

    ''' <summary>
    ''' Once the user starts editing a cell marked as a missing ledger, its highlight is removed.
    ''' The RGB is formatted as upper-case hex and compared with the same colour set in
    ''' rb_LoadTallyData_CheckedChanged.
    ''' </summary>
    Private Sub dgv_PreviewData_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgv_PreviewData.CellBeginEdit
        If editModeOn Then
            Dim ColInd As Integer
            ColInd = dgv_PreviewData.CurrentCell.ColumnIndex
            Dim celback As Color = dgv_PreviewData.Rows(e.RowIndex).Cells(ColInd).Style.BackColor
            Dim hex As String = String.Format("#{0:X2}{1:X2}{2:X2}", celback.R, celback.G, celback.B)
            If hex = "#FFC0C0" Then
                dgv_PreviewData.Rows(e.RowIndex).Cells(ColInd).Style.BackColor = Color.White
            End If
        End If
    End Sub

    ''' <summary>
    ''' One of two ways to turn on edit mode. After it, the grid stays editable for the life of the
    ''' form.
    ''' </summary>
    Private Sub dgv_PreviewData_DoubleClick(sender As Object, e As EventArgs) Handles dgv_PreviewData.DoubleClick
        If editModeOn = False Then
            Dim Res As Integer = MessageBox.Show("Do you want to edit the data?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If Res = System.Windows.Forms.DialogResult.Yes Then
                editModeOn = True
                dgv_PreviewData.ReadOnly = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Records the right-clicked row in rindex for the insert and delete items. The menu is
    ''' attached only when the click lands on a row, so a click on a header (index -1) adds none.
    ''' The fifth menu item is shown only while rb_LoadTallyData is checked.
    ''' </summary>
    Private Sub dgv_PreviewData_MouseDown(sender As Object, e As MouseEventArgs) Handles dgv_PreviewData.MouseDown
        If (e.Button = MouseButtons.Right And editModeOn = True) Then
            rindex = dgv_PreviewData.HitTest(e.X, e.Y).RowIndex
            If rindex >= 0 Then
                dgv_PreviewData.ContextMenuStrip = cms_InsertRow
            End If
            If rb_LoadTallyData.Checked = False Then
                cms_InsertRow.Items(4).Visible = False
            Else
                cms_InsertRow.Items(4).Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts a blank row above the last right-clicked row; invalid positions are swallowed.
    ''' </summary>
    Private Sub tsm_InsertRowMenu_Click(sender As Object, e As EventArgs) Handles tsm_InsertRowMenu.Click
        Try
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
            CopyRowIndex = dgv_PreviewData.CurrentRow.Index
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Inserting at the paste position shifts every row at or below it down by one, so the copied
    ''' index is corrected first. For example, copy row 5 and paste at row 2: the source is now row
    ''' 6. Copy row 1 and paste at row 3: the source stays at row 1.
    ''' </summary>
    Private Sub PasteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteRowToolStripMenuItem.Click
        Try
            PasteRowIndex = dgv_PreviewData.CurrentRow.Index
            dgv_PreviewData.Rows.Insert(PasteRowIndex)
            Dim sourceRowIndex As Integer = CopyRowIndex
            If sourceRowIndex >= PasteRowIndex Then sourceRowIndex += 1
            For i As Integer = 0 To dgv_PreviewData.ColumnCount - 1
                dgv_PreviewData.Rows(PasteRowIndex).Cells(i).Value = dgv_PreviewData.Rows(sourceRowIndex).Cells(i).Value
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After the creation dialog closes, the ledger lists are reloaded and the snapshot is written
    ''' back. The current row then gets GlobalVariable1.CreatedLedgerNameBank, which the dialog is
    ''' expected to set.
    ''' </summary>
    Private Sub CreateLedgerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateLedgerToolStripMenuItem.Click

        Dim List_Ledg As List(Of Object) = New List(Of Object)
        Try
            List_Ledg = (From row As DataGridViewRow In dgv_PreviewData.Rows Select row.Cells("Led_Name").Value).ToList()
        Catch ex As Exception
        End Try
        Dim frmcreateLed As New Frm_AlterLedgersNew()
        frmcreateLed.Text = "Create Ledgers"
        frmcreateLed.Type = "Create"
        frmcreateLed.Grp_ImportTo.Enabled = True
        frmcreateLed.ShowDialog()
        LoadLedgers()
        Try
            For i As Integer = 0 To List_Ledg.Count - 1
                Try
                    dgv_PreviewData.Rows(i).Cells("Led_Name").Value = List_Ledg(i).ToString
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
        Try
            dgv_PreviewData.Rows(dgv_PreviewData.CurrentCell.RowIndex).Cells("Led_Name").Value = GlobalVariable1.CreatedLedgerNameBank
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Passes the grid itself, the current row index and the data-source mode to the form view.
    ''' BWAvailable is only set to true here, never cleared.
    ''' </summary>
    Private Sub ViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewToolStripMenuItem.Click
        Try
            Dim frmView As New Frm_SalariesVchFormView()
            frmView.BankName = BankName
            If rb_LoadTallyData.Checked Then
                frmView.TallyDataConn = True
            Else
                frmView.TallyDataConn = False
            End If
            frmView.dgv_SalesVchData = dgv_PreviewData
            If BWAvailable Then
                frmView.BWAvailable = True
            End If
            frmView.Indx = dgv_PreviewData.CurrentCell.RowIndex
            frmView.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            For Each row As DataGridViewRow In dgv_PreviewData.SelectedRows
                dgv_PreviewData.Rows.Remove(row)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The same edit-mode switch as the double-click, but without asking first; it does nothing if
    ''' editing is already on.
    ''' </summary>
    Private Sub Btn_EditData_Click(sender As Object, e As EventArgs) Handles Btn_EditData.Click
        If editModeOn = False Then
            editModeOn = True
            dgv_PreviewData.ReadOnly = False
            MessageBox.Show("The data in the table can be edited now(Right click to insert/delete/copy/paste rows).", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' The same as the context-menu view, except the row comes from CurrentRow rather than
    ''' CurrentCell.
    ''' </summary>
    Private Sub btn_View_Click(sender As Object, e As EventArgs) Handles btn_View.Click
        Try
            Dim frmView As New Frm_SalariesVchFormView()
            frmView.BankName = BankName
            If rb_LoadTallyData.Checked Then
                frmView.TallyDataConn = True
            Else
                frmView.TallyDataConn = False
            End If
            frmView.dgv_SalesVchData = dgv_PreviewData
            If BWAvailable Then
                frmView.BWAvailable = True
            End If
            frmView.Indx = dgv_PreviewData.CurrentRow.Index
            frmView.ShowDialog()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The dialog result is not checked, so savePAth takes whatever SelectedPath holds after the
    ''' dialog closes.
    ''' </summary>
    Private Sub btn_BrowseForFolder_Click(sender As Object, e As EventArgs) Handles btn_BrowseForFolder.Click
        FolderBrowserDialog1.ShowDialog()
        txt_FolderPath.Text = FolderBrowserDialog1.SelectedPath
        savePAth = txt_FolderPath.Text
    End Sub
End Class
