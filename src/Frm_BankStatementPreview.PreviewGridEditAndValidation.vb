' Edits, numbers and validates the bank-statement rows shown in dgv_PreviewData. A voucher-type
' dropdown column is built from the shared ListofVoucherTypes list. Voucher numbers continue from
' the last numbers read over ODBC (only when rb_LoadTallyData is checked) and are written to
' VchNumber, grouped by SlNo. Editing is gated by editModeOn, which a confirmed double-click turns
' on, and the row menu handlers pass row positions to each other through rindex, CopyRowIndex and
' PasteRowIndex. Validation paints faulty cells #ffc0c0 and counts them in MandatoryInvalidCnt and
' DebitCreditValid, which the Validate button reads to pick its message; CellBeginEdit turns that
' colour back to white when such a cell is edited.
Partial Public Class Frm_BankStatementPreview
    Inherits System.Windows.Forms.Form

    Public Sub AddVoucherTypesCol()
        'Add the VoucherTypes column into the datagrid view and avoids duplication of Voucher Types in the dropdown list
        Try
            'Search for existing column and if exists, remove the same
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception
        End Try

        ' i is the insert position: 3 when a Led_Name column exists, 2 otherwise.
        ' Columns("Led_Name") gives Nothing when the column is absent, and IndexOf(Nothing)
        ' returns -1. If the lookup throws instead, i keeps 0 and the dropdown goes first.
        Dim i As Integer = 0
        Dim PosCol As Integer
        Try
            PosCol = dgv_PreviewData.Columns.IndexOf(dgv_PreviewData.Columns("Led_Name"))
            If PosCol < 0 Then
                i = 2
            Else
                i = 3
            End If
        Catch ex As Exception

        End Try

        Dim DGVComboBox As DataGridViewComboBoxColumn
        DGVComboBox = New DataGridViewComboBoxColumn()
        DGVComboBox.HeaderText = "VchType"
        DGVComboBox.Name = "VchType"

        Dim LIst_DGVComboData As List(Of String)
        LIst_DGVComboData = New List(Of String)()

        ' Distinct keeps each voucher type once. For example, {"Payment","Receipt","Payment"}
        ' gives two dropdown items.
        LIst_DGVComboData.AddRange(ListofVoucherTypes.Distinct)
        For j As Integer = 0 To LIst_DGVComboData.Count - 1
            ' Each string is passed alone to the ParamArray AddRange, so it adds exactly one item.
            DGVComboBox.Items.AddRange(LIst_DGVComboData(j))
        Next
        dgv_PreviewData.Columns.Insert(i, DGVComboBox)
        dgv_PreviewData.Columns("VchType").Width = 200
        ' DisplayIndex is set to the same value as the insert position, so the column appears on
        ' screen where it was inserted even if other columns were reordered.
        dgv_PreviewData.Columns("VchType").DisplayIndex = i
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
        ' The shared list is emptied after use. A second call with nothing collected in between
        ' builds a column with an empty dropdown.
        ListofVoucherTypes.Clear()
    End Sub

    ''' <summary>
    ''' Resets the three last-number fields, then reads $LastNumber for the Payment, Receipt and
    ''' Contra voucher types over one ODBC connection. A field stays Nothing when its query fails or
    ''' returns no row.
    ''' </summary>
    Public Sub GetVchNofromTally()
        PaymentVchNo = Nothing
        ReceiptVchNo = Nothing
        ContraVchNo = Nothing
        Try
            Dim OdbcConnlevel As Odbc.OdbcConnection = Nothing

            Dim ListofVoucherTypes As New List(Of String)()
            ' The DSN is chosen by process bitness: a 4-byte pointer selects the 32-bit DSN and an
            ' 8-byte pointer selects the 64-bit one.
            If IntPtr.Size = 4 Then
                OdbcConnlevel = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                OdbcConnlevel = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If

            Try
                Dim StrProductName As String = "Select $LastNumber from VoucherType where $Name = 'Payment'"
                Dim Cmd_Productid As New Odbc.OdbcCommand(StrProductName)
                ' The connection is opened only inside this first Try. If Open throws, the Receipt
                ' and Contra commands run against an unopened connection, land in their own Catch
                ' blocks, and leave those fields Nothing.
                OdbcConnlevel.Open()
                Cmd_Productid.Connection = OdbcConnlevel
                Dim Rdr_ProductID As Odbc.OdbcDataReader = Cmd_Productid.ExecuteReader()
                ' If several rows come back, the last row's value wins.
                While (Rdr_ProductID.Read = True)
                    PaymentVchNo = Rdr_ProductID(0).ToString()
                End While
            Catch ex As Exception

            End Try
            Try
                Dim StrProductName As String = "Select $LastNumber from VoucherType where $Name = 'Receipt'"
                Dim Cmd_Productid As New Odbc.OdbcCommand(StrProductName)
                Cmd_Productid.Connection = OdbcConnlevel
                Dim Rdr_ProductID As Odbc.OdbcDataReader = Cmd_Productid.ExecuteReader()
                While (Rdr_ProductID.Read = True)
                    ReceiptVchNo = Rdr_ProductID(0).ToString()
                End While
            Catch ex As Exception

            End Try
            Try
                Dim StrProductName As String = "Select $LastNumber from VoucherType where $Name = 'Contra'"
                Dim Cmd_Productid As New Odbc.OdbcCommand(StrProductName)
                Cmd_Productid.Connection = OdbcConnlevel
                Dim Rdr_ProductID As Odbc.OdbcDataReader = Cmd_Productid.ExecuteReader()
                While (Rdr_ProductID.Read = True)
                    ContraVchNo = Rdr_ProductID(0).ToString()
                End While
            Catch ex As Exception

            End Try
            OdbcConnlevel.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The serial for each voucher type starts at its last number plus one. Consecutive rows that
    ''' share an SlNo get the same voucher number, and a type's serial advances only on the row
    ''' where SlNo changes.
    ''' </summary>
    Protected Sub AutoNumberVouchers()
        'Populates the Voucher numbers for the Contra, Payment and Receipt voucher types for each serial number.
        Try
            'Clear if any previous data exists
            PaymentVchNo = Nothing
            ReceiptVchNo = Nothing
            ContraVchNo = Nothing
            Dim RcptSerial As Integer = 1
            Dim PmtSerial As Integer = 1
            Dim ContraSerial As Integer = 1

            Dim PmtLastVchNo As New System.Text.StringBuilder 'contains latest vch no
            Dim PmtVchNo As New System.Text.StringBuilder 'contains prefix
            Dim RcptLastVchNo As New System.Text.StringBuilder 'contains latest vch no
            Dim RcptVchNo As New System.Text.StringBuilder 'contains prefix
            Dim ContraLastVchNo As New System.Text.StringBuilder 'contains latest vch no
            Dim CntrVchNo As New System.Text.StringBuilder 'contains prefix

            ' Without the data-source option, the fields stay Nothing after the reset above, so
            ' every series starts at 1 with no prefix.
            If rb_LoadTallyData.Checked = True Then
                GetVchNofromTally()
            End If

            'To extract constant prefix part
            Try
                ' Digits go into the number builder and letters or the listed punctuation go into
                ' the prefix; spaces and other characters are dropped. "PMT/00012" gives prefix
                ' "PMT/" and digits "00012", but digits are gathered from anywhere, so "A1B2"
                ' gives "AB" and "12". When the value is Nothing, the loop throws and both
                ' builders stay empty.
                For Each c As Char In PaymentVchNo
                    If Char.IsNumber(c) Then
                        PmtLastVchNo.Append(c)
                    ElseIf Char.IsLetter(c) Or System.Text.RegularExpressions.Regex.IsMatch(c, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                        PmtVchNo.Append(c)
                    End If
                Next
            Catch ex As Exception
            End Try

            Try
                For Each c As Char In ReceiptVchNo
                    If Char.IsNumber(c) Then
                        RcptLastVchNo.Append(c)
                    ElseIf Char.IsLetter(c) Or System.Text.RegularExpressions.Regex.IsMatch(c, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                        RcptVchNo.Append(c)
                    End If
                Next
            Catch ex As Exception
            End Try

            Try
                For Each c As Char In ContraVchNo
                    If Char.IsNumber(c) Then
                        ContraLastVchNo.Append(c)
                    ElseIf Char.IsLetter(c) Or System.Text.RegularExpressions.Regex.IsMatch(c, "[`~!@#\$%\^&\*\(\)_\-\+=\{\}\[\]\\\|:;""'<>,\.\?/]") Then
                        CntrVchNo.Append(c)
                    End If
                Next
            Catch ex As Exception
            End Try

            'Taking the latest voucher no as the starting no for auto number assignment
            Try
                ' CInt("00012") + 1 = 13, so leading zeros are not kept. An empty digit string
                ' makes CInt throw, and the serial falls back to 1.
                RcptSerial = CInt(RcptLastVchNo.ToString) + 1
            Catch ex As Exception
                RcptSerial = 1
            End Try

            Try
                PmtSerial = CInt(PmtLastVchNo.ToString) + 1
            Catch ex As Exception
                PmtSerial = 1
            End Try

            Try
                ContraSerial = CInt(ContraLastVchNo.ToString) + 1
            Catch ex As Exception
                ContraSerial = 1
            End Try

            'Initializing the temporary variables to null
            Dim NextSlNo As String = Nothing
            Dim SlNo As String = Nothing
            Dim VchType As String = Nothing
            For i As Integer = 0 To dgv_PreviewData.Rows.Count - 1
                Try
                    SlNo = dgv_PreviewData.Rows(i).Cells("SlNo").Value
                    ' On the last row, Rows(i + 1) throws and NextSlNo keeps the previous
                    ' iteration's value, which is this row's SlNo. Its serial therefore does not
                    ' advance.
                    NextSlNo = dgv_PreviewData.Rows(i + 1).Cells("SlNo").Value
                Catch ex As Exception
                End Try

                If dgv_PreviewData.Rows(i).Cells("VchType").Value = "Receipt" Then
                    ' Example: three Receipt rows with SlNo 1, 1, 2, prefix "PMT/" style "RC/" and
                    ' serial 13 get "RC/13", "RC/13" and "RC/14". Rows of other types, or with no
                    ' matching type, are left unchanged.
                    dgv_PreviewData.Rows(i).Cells("VchNumber").Value = RcptVchNo.ToString + CStr(RcptSerial)
                    If SlNo <> NextSlNo Then
                        RcptSerial += 1
                    End If
                ElseIf dgv_PreviewData.Rows(i).Cells("VchType").Value = "Payment" Then
                    dgv_PreviewData.Rows(i).Cells("VchNumber").Value = PmtVchNo.ToString + CStr(PmtSerial)
                    If SlNo <> NextSlNo Then
                        PmtSerial += 1
                    End If
                ElseIf dgv_PreviewData.Rows(i).Cells("VchType").Value = "Contra" Then
                    dgv_PreviewData.Rows(i).Cells("VchNumber").Value = CntrVchNo.ToString + CStr(ContraSerial)
                    If SlNo <> NextSlNo Then
                        ContraSerial += 1
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the statement view on the current row and passes the bank name, the data-source flag
    ''' and the CC/BW flags. The CC/BW flags are only ever set to True here. If there is no current
    ''' row, the NullReferenceException is swallowed and no form opens.
    ''' </summary>
    Private Sub btn_View_Click(sender As Object, e As EventArgs) Handles btn_View.Click
        Try
            Dim FrmBankStatement = New Frm_BankStatementFormView
            FrmBankStatement.BankName = BankName
            If rb_LoadTallyData.Checked = True Then
                FrmBankStatement.TallyDataConn = True
            Else
                FrmBankStatement.TallyDataConn = False
            End If
            FrmBankStatement.dgv_BankData = dgv_PreviewData
            If CCAvailable = True Then
                FrmBankStatement.CCAvailable = True
            End If
            If BWAvailable = True Then
                FrmBankStatement.BWAvailable = True
            End If
            FrmBankStatement.Indx = dgv_PreviewData.CurrentRow.Index
            FrmBankStatement.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click
        ' Only on Yes are the host application's ScreenUpdating and DisplayAlerts restored,
        ' closeform set, and the form closed. On No, nothing changes.
        If MessageBox.Show(Me, "This will close the form without saving the data. Do you want to close?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.closeform = True
            Me.Close()
        End If
    End Sub

    Private Sub dgv_PreviewData_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles dgv_PreviewData.CellBeginEdit
        If editModeOn = True Then
            Dim col As Integer
            ' The column is taken from CurrentCell, not from e.ColumnIndex, while the row comes
            ' from the event.
            col = dgv_PreviewData.CurrentCell.ColumnIndex
            Dim cellColor As Color
            cellColor = dgv_PreviewData.Rows(e.RowIndex).Cells(col).Style.BackColor
            ' The colour is formatted as #RRGGBB. A cell with no style colour has Color.Empty (R,
            ' G and B all 0), so it gives "#000000" and is left alone.
            Dim hexValue As String = String.Format("#{0:X2}{1:X2}{2:X2}", cellColor.R, cellColor.G, cellColor.B)
            ' #FFC0C0 is the highlight the validation routines apply, so editing a flagged cell
            ' clears its highlight.
            If hexValue = "#FFC0C0" Then
                dgv_PreviewData.Rows(e.RowIndex).Cells(col).Style.BackColor = Color.White
            End If
        End If
    End Sub

    Private Sub dgv_PreviewData_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_PreviewData.CellClick
        If editModeOn = True Then
            Dim col As Integer
            col = dgv_PreviewData.CurrentCell.ColumnIndex
            ' In edit mode, clicking a cell in column index 2 whose value equals BankName locks
            ' that cell. Header clicks (row -1) are skipped.
            If col = 2 AndAlso e.RowIndex >= 0 Then
                If dgv_PreviewData.Rows(e.RowIndex).Cells(col).Value = BankName Then
                    dgv_PreviewData.Rows(e.RowIndex).Cells(col).ReadOnly = True
                End If
            End If
        End If
    End Sub

    Private Sub dgv_PreviewData_DoubleClick(sender As Object, e As EventArgs) Handles dgv_PreviewData.DoubleClick
        ' Edit mode starts only after confirmation and makes the whole grid writable.
        If editModeOn = False Then
            If MessageBox.Show(Me, "Do you want to edit the data?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                editModeOn = True
                dgv_PreviewData.ReadOnly = False
            End If
        End If
    End Sub

    Private Sub dgv_PreviewData_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgv_PreviewData.MouseDown
        If e.Button = MouseButtons.Right And editModeOn = True Then
            ' HitTest gives -1 outside data rows, and in that case no menu is attached. Once
            ' attached, cms_InsertRow stays on the grid for later right-clicks.
            rindex = (Me.dgv_PreviewData.HitTest(e.X, e.Y).RowIndex) ' get index of row
            If rindex >= 0 Then
                dgv_PreviewData.ContextMenuStrip = cms_InsertRow
            End If
        End If
    End Sub

    Private Sub tsm_InsertRowMenu_Click(sender As Object, e As EventArgs) Handles tsm_InsertRowMenu.Click
        Try
            ' Inserts a blank row at the last right-clicked position, pushing that row down. An
            ' out-of-range rindex throws and is swallowed.
            dgv_PreviewData.Rows.Insert(rindex)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeleteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteRowToolStripMenuItem.Click
        Try
            ' Removing the uncommitted new row, or using a stale rindex, throws and is silently
            ' ignored.
            dgv_PreviewData.Rows.RemoveAt(rindex)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CopyRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyRowToolStripMenuItem.Click
        Try
            ' Only the row index is stored. Cell values are read at paste time, so edits made
            ' between copy and paste are included.
            CopyRowIndex = dgv_PreviewData.CurrentRow.Index
        Catch ex As Exception

        End Try
    End Sub

    Private Sub PasteRowToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteRowToolStripMenuItem.Click
        Try
            PasteRowIndex = dgv_PreviewData.CurrentRow.Index
            Dim SourceRowIndex As Integer = CopyRowIndex
            ' Inserting at PasteRowIndex moves every row at or below it down by one, so the source
            ' index must shift too. Copying row 5 and pasting at 2 reads row 6 after the insert;
            ' copying row 1 and pasting at 4 still reads row 1.
            If SourceRowIndex >= PasteRowIndex Then
                SourceRowIndex += 1
            End If
            dgv_PreviewData.Rows.Insert(PasteRowIndex)
            Dim count As Integer
            count = dgv_PreviewData.ColumnCount
            ' Every column's value is copied, including SlNo, so the pasted row joins the source
            ' row's voucher group when adjacent.
            For i = 0 To count - 1
                dgv_PreviewData.Rows(PasteRowIndex).Cells(i).Value = dgv_PreviewData.Rows(SourceRowIndex).Cells(i).Value
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CreateLedgerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateLedgerToolStripMenuItem.Click
        Dim CurrentLedgerNames As New List(Of String)()
        Try
            ' Takes a snapshot of every row's Led_Name before the dialog. A Nothing value, or a
            ' missing column, is stored as "".
            For Each dgvr As DataGridViewRow In dgv_PreviewData.Rows
                Dim CurrentLedger As String = Nothing
                Try
                    CurrentLedger = dgvr.Cells("Led_Name").Value.ToString()
                Catch ex As Exception
                    CurrentLedger = ""
                End Try
                CurrentLedgerNames.Add(CurrentLedger)
            Next
        Catch ex As Exception

        End Try
        Dim FrmCrtLedgerObj As New Frm_AlterLedgersNew
        FrmCrtLedgerObj.Text = "Create Ledgers"
        FrmCrtLedgerObj.Type = "Create"
        FrmCrtLedgerObj.Grp_ImportTo.Enabled = True
        FrmCrtLedgerObj.ShowDialog()
        LoadLedgers()
        ' Writes the names back by position after LoadLedgers, so rows keep the names they had
        ' before the dialog. Row positions must not change while the dialog is open.
        For i = 0 To CurrentLedgerNames.Count - 1
            dgv_PreviewData.Rows(i).Cells("Led_Name").Value = CurrentLedgerNames(i).ToString
        Next
        Try
            ' The current row then receives the ledger name the dialog left in
            ' CreatedLedgerNameBank.
            dgv_PreviewData.Rows(dgv_PreviewData.CurrentCell.RowIndex).Cells("Led_Name").Value = GlobalVariable1.CreatedLedgerNameBank
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ViewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewToolStripMenuItem.Click
        Try
            ' Unlike btn_View, this opens the view without the data-source or CC/BW flags and
            ' takes the row from CurrentCell.
            Dim FrmBankStatement = New Frm_BankStatementFormView
            FrmBankStatement.BankName = BankName
            FrmBankStatement.dgv_BankData = dgv_PreviewData
            FrmBankStatement.Indx = dgv_PreviewData.CurrentCell.RowIndex
            FrmBankStatement.ShowDialog()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_Validate_Click(sender As Object, e As EventArgs) Handles btn_Validate.Click
        Try
            WINCER_PF.processThread.Show("Validating data...Please wait")
            ' Both validations run before the message so that both counters are fresh. The four
            ' branches cover each combination of zero and non-zero counts.
            ValidateMandatoryFields()
            ValidateDebitAndCredit()
            GlobalVariable1.EndPrb()
            If MandatoryInvalidCnt = 0 And DebitCreditValid = 0 Then
                MessageBox.Show(Me, "Mandatory and Totals are valid.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GlobalVariable1.EndPrb()
            ElseIf MandatoryInvalidCnt <> 0 And DebitCreditValid <> 0 Then
                GlobalVariable1.EndPrb()
                MessageBox.Show(Me, "Please enter the mandatory data and verify the debit and credit values for highlighted cells", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf MandatoryInvalidCnt <> 0 And DebitCreditValid = 0 Then
                GlobalVariable1.EndPrb()
                MessageBox.Show(Me, "Please enter the data required for the mandatory fields.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf DebitCreditValid <> 0 And MandatoryInvalidCnt = 0 Then
                GlobalVariable1.EndPrb()
                MessageBox.Show(Me, "The debit and credit values for the highlighted cells are not tallying.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                GlobalVariable1.EndPrb()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds one to MandatoryInvalidCnt for each empty cell among TrDate, Led_Name, VchType,
    ''' VchNumber and TransType, so a row missing two fields adds 2. The uncommitted new row is
    ''' skipped. Highlights on cells that are now filled stay until CellBeginEdit clears them.
    ''' </summary>
    Protected Sub ValidateMandatoryFields()
        Try
            MandatoryInvalidCnt = 0
            For Each row As DataGridViewRow In dgv_PreviewData.Rows
                If row.IsNewRow Then
                    Continue For
                Else
                    If row.Cells("TrDate").Value Is Nothing Or row.Cells("TrDate").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("TrDate").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("TrDate").Tag = "Mandatory data."
                    End If

                    If row.Cells("Led_Name").Value Is Nothing Or row.Cells("Led_Name").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("Led_Name").Tag = "Mandatory data."
                    End If

                    If row.Cells("VchType").Value Is Nothing Or row.Cells("VchType").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("VchType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("VchType").Tag = "Mandatory data."
                    End If

                    If row.Cells("VchNumber").Value Is Nothing Or row.Cells("VchNumber").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("VchNumber").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("VchNumber").Tag = "Mandatory data."
                    End If

                    If row.Cells("TransType").Value Is Nothing Or row.Cells("TransType").Value = "" Then
                        MandatoryInvalidCnt = MandatoryInvalidCnt + 1
                        row.Cells("TransType").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                        row.Cells("TransType").Tag = "Mandatory data."
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Treats each run of consecutive rows with equal SlNo as one voucher, sums its Debit and
    ''' Credit, and compares the totals at the run's last row. Each unbalanced run adds one to
    ''' DebitCreditValid, and all of its Debit and Credit cells are painted and given a tooltip.
    ''' </summary>
    Protected Sub ValidateDebitAndCredit()
        Try
            Dim TotalDebit As Decimal = 0
            Dim TotalCredit As Decimal = 0
            DebitCreditValid = 0
            Dim RowIdxList As List(Of Integer) = New List(Of Integer)()
            For i As Integer = 0 To dgv_PreviewData.Rows.Count - 1
                Try
                    ' Both branches add the row to the current run; only the else branch, reached
                    ' when the next SlNo differs or this is the last row, closes the run. Equal
                    ' SlNo values that are not adjacent form separate runs.
                    If i + 1 < dgv_PreviewData.Rows.Count AndAlso dgv_PreviewData.Rows(i).Cells("SlNo").Value = dgv_PreviewData.Rows(i + 1).Cells("SlNo").Value Then
                        RowIdxList.Add(i)
                        Try
                            ' A Nothing cell converts to 0, and a non-numeric value throws and is
                            ' skipped, so it counts as nothing toward the total.
                            TotalDebit = TotalDebit + Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Debit").Value)
                        Catch ex As Exception
                        End Try
                        Try
                            TotalCredit = TotalCredit + Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Credit").Value)
                        Catch ex As Exception
                        End Try
                    Else
                        RowIdxList.Add(i)
                        Try
                            TotalDebit = TotalDebit + Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Debit").Value)
                        Catch ex As Exception
                        End Try
                        Try
                            TotalCredit = TotalCredit + Convert.ToDecimal(dgv_PreviewData.Rows(i).Cells("Credit").Value)
                        Catch ex As Exception
                        End Try
                        ' Example: SlNo 7 rows with Debit 500 / Credit 0 and Debit 0 / Credit 450
                        ' total 500 against 450, so both rows are highlighted and the count rises
                        ' by 1. Totals and the row list are reset either way, ready for the next
                        ' run.
                        If TotalDebit = TotalCredit Then
                            TotalDebit = 0
                            TotalCredit = 0
                            RowIdxList.Clear()
                        Else
                            DebitCreditValid = DebitCreditValid + 1
                            For k As Integer = 0 To RowIdxList.Count - 1
                                dgv_PreviewData.Rows(RowIdxList(k)).Cells("Debit").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(RowIdxList(k)).Cells("Debit").ToolTipText = "Debit & Credit does not Tally"
                                dgv_PreviewData.Rows(RowIdxList(k)).Cells("Credit").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows(RowIdxList(k)).Cells("Credit").ToolTipText = "Debit & Credit does not Tally"
                            Next
                            TotalDebit = 0
                            TotalCredit = 0
                            RowIdxList.Clear()
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub rb_CurrentWB_CheckedChanged(sender As Object, e As EventArgs) Handles rb_CurrentWB.CheckedChanged
        ' Choosing the current workbook hides the folder path, its label, the browse button and
        ' the file name; any other choice shows them.
        If rb_CurrentWB.Checked = True Then
            txt_FolderPath.Visible = False
            Label1.Visible = False
            btn_BrowseForFolder.Visible = False
            txt_FileName.Visible = False
        Else
            txt_FolderPath.Visible = True
            Label1.Visible = True
            btn_BrowseForFolder.Visible = True
            txt_FileName.Visible = True
        End If
    End Sub
End Class
