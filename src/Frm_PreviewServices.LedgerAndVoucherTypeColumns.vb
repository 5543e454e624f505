' A form that previews imported voucher rows in a grid and connects them to an accounting data
' source read over ODBC. On load, it shows only the grid columns that hold values or are core
' columns. When the user chooses to load live data, the change handler first copies the current
' voucher-type and ledger cell values out of the grid. It then rebuilds those two columns as
' drop-down lists filled from the source, checks every row against the names it loaded, and writes
' the copied values back. Choosing manual entry rebuilds the two columns as free-text columns
' instead. The form-level lists ListofLedgers, listOfledgerstoTest and ListofVoucherTypes, and the
' flag Noreloadledgers, carry results from the loaders to the handler.
Imports WINCER_PF
Imports WINCER_PF.processThread
Imports System.Net.NetworkInformation
Imports WINCER_PF.WINCER
Imports System.Data.Odbc
Imports PagedDataGridView
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports WINCER_GRD.GRD
Imports Mixpanel

Partial Public Class Frm_PreviewServices
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns the host Excel application's alerts and screen refresh back on however the form
    ''' closes, not only through the Close button.
    ''' </summary>
    Private Sub Frm_PreviewServices_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub Frm_PreviewServices_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        dgv_PreviewData.ReadOnly = True
        ' Runs after the grid already holds its rows, because the visibility pass counts values
        ' per column.
        MakeColumnsVisibleBasedOnCountOfValues()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Sets each column's visibility from whether any row holds a value. Traced case by case, a
    ''' column ends visible when it has at least one non-empty cell or is one of the six core
    ''' columns. For an empty column, the flag checks set Visible to True, but the core-name check
    ''' after them sets it False for any other name. For example, an empty CostCentre column ends
    ''' hidden even when CCAvailable is True.
    ''' </summary>
    Protected Sub MakeColumnsVisibleBasedOnCountOfValues()
        Try
            For column As Integer = 0 To dgv_PreviewData.Columns.Count - 1
                Dim countOfValues = 0
                Try
                    ' Counts rows whose cell value is neither Nothing nor empty text. If this
                    ' throws, countOfValues stays 0 and the empty-column branch below still runs
                    ' after the Catch.
                    countOfValues = dgv_PreviewData.Rows.Cast(Of DataGridViewRow)().Count(Function(row) CheckNotEmpty(row.Cells(column).Value))
                Catch ex As Exception
                    If CCAvailable = True Then
                        If dgv_PreviewData.Columns(column).Name = "CostCentre" Or dgv_PreviewData.Columns(column).Name = "CostCentre" Or dgv_PreviewData.Columns(column).Name = "CCDebit" Or dgv_PreviewData.Columns(column).Name = "CCCredit" Then
                            dgv_PreviewData.Columns(column).Visible = True
                        End If
                    End If
                    If BWAvailable = True Then
                        If dgv_PreviewData.Columns(column).Name = "BillType" Or dgv_PreviewData.Columns(column).Name = "RefName" Or dgv_PreviewData.Columns(column).Name = "BWDebit" Or dgv_PreviewData.Columns(column).Name = "BWCredit" Or dgv_PreviewData.Columns(column).Name = "CreditPeriod" Then
                            dgv_PreviewData.Columns(column).Visible = True
                        End If
                    End If

                    If InventoriesAvailable = True Then
                        If dgv_PreviewData.Columns(column).Name = "ItemName" Or dgv_PreviewData.Columns(column).Name = "UOM" Or dgv_PreviewData.Columns(column).Name = "Rate" Or dgv_PreviewData.Columns(column).Name = "Quantity" Or dgv_PreviewData.Columns(column).Name = "LedgerItem" Or dgv_PreviewData.Columns(column).Name = "Godown" Then
                            dgv_PreviewData.Columns(column).Visible = True
                        End If
                        If dgv_PreviewData.Columns(column).Name = "BillDueDate" Then
                            dgv_PreviewData.Columns(column).HeaderText = "Due Date"
                        End If
                        If dgv_PreviewData.Columns(column).Name = "BuyerName" Then
                            dgv_PreviewData.Columns(column).HeaderText = "BuyerName/Seller Name/Buyers Debit Note No"
                        End If
                        If dgv_PreviewData.Columns(column).Name = "PartyLedgerName" Then
                            dgv_PreviewData.Columns(column).HeaderText = "PartyName"
                        End If
                    End If
                End Try
                Dim colName As String = dgv_PreviewData.Columns(column).Name
                ' A column with any value is shown whatever its name, and it skips the header
                ' renames in the other branch.
                If (countOfValues > 0) Then
                    dgv_PreviewData.Columns(column).Visible = True
                Else
                    If CCAvailable = True Then
                        If dgv_PreviewData.Columns(column).Name = "CostCentre" Or dgv_PreviewData.Columns(column).Name = "CostCentre" Or dgv_PreviewData.Columns(column).Name = "CCDebit" Or dgv_PreviewData.Columns(column).Name = "CCCredit" Then
                            dgv_PreviewData.Columns(column).Visible = True
                        End If
                    End If
                    If BWAvailable = True Then
                        If dgv_PreviewData.Columns(column).Name = "BillType" Or dgv_PreviewData.Columns(column).Name = "RefName" Or dgv_PreviewData.Columns(column).Name = "BWDebit" Or dgv_PreviewData.Columns(column).Name = "BWCredit" Or dgv_PreviewData.Columns(column).Name = "CreditPeriod" Then
                            dgv_PreviewData.Columns(column).Visible = True
                        End If
                    End If

                    If InventoriesAvailable = True Then
                        If dgv_PreviewData.Columns(column).Name = "ItemName" Or dgv_PreviewData.Columns(column).Name = "UOM" Or dgv_PreviewData.Columns(column).Name = "Rate" Or dgv_PreviewData.Columns(column).Name = "Quantity" Or dgv_PreviewData.Columns(column).Name = "LedgerItem" Or dgv_PreviewData.Columns(column).Name = "Godown" Then
                            dgv_PreviewData.Columns(column).Visible = True
                        End If
                        ' These header renames happen only for empty columns when
                        ' InventoriesAvailable is True. A BillDueDate column that holds values
                        ' keeps its original header.
                        If dgv_PreviewData.Columns(column).Name = "BillDueDate" Then
                            dgv_PreviewData.Columns(column).HeaderText = "Due Date"
                        End If
                        If dgv_PreviewData.Columns(column).Name = "BuyerName" Then
                            dgv_PreviewData.Columns(column).HeaderText = "BuyerName/Seller Name/Buyers Debit Note No"
                        End If
                        If dgv_PreviewData.Columns(column).Name = "PartyLedgerName" Then
                            dgv_PreviewData.Columns(column).HeaderText = "PartyName"
                        End If
                    End If
                    ' The final word for empty columns: these six stay visible and every other
                    ' empty column is hidden. This overrides the flag-based settings just above.
                    If dgv_PreviewData.Columns(column).Name = "SlNo" Or dgv_PreviewData.Columns(column).Name = "TrDate" Or
                           dgv_PreviewData.Columns(column).Name = "VchType" Or dgv_PreviewData.Columns(column).Name = "VchNumber" Or
                           dgv_PreviewData.Columns(column).Name = "Debit" Or dgv_PreviewData.Columns(column).Name = "Credit" Then
                        dgv_PreviewData.Columns(column).Visible = True
                    Else
                        dgv_PreviewData.Columns(column).Visible = False
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills two lists in the same order: source ledger names as returned, and their lowercase
    ''' copies. An index found in the lowercase list therefore picks the source spelling from
    ''' ListofLedgers. Both lists are cleared first so that repeated calls do not pile up
    ''' duplicates.
    ''' </summary>
    Sub LoadLedgers()
        ListofLedgers.Clear()
        listOfledgerstoTest.Clear()
        Dim objODBC As OdbcConnection = Nothing
        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen matches
        ' the process bitness.
        If IntPtr.Size = 4 Then
            objODBC = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            objODBC = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
        End If
        Dim strSQLForLed As String = "Select $Name from Ledger order by $Name"
        Dim cmd As OdbcCommand = New OdbcCommand(strSQLForLed)
        ' If Open or ExecuteReader throws, the reader and connection are not closed here, and the
        ' exception reaches the caller's Catch.
        objODBC.Open()
        cmd.Connection = objODBC
        Dim reader As OdbcDataReader = cmd.ExecuteReader()
        While reader.Read()
            ListofLedgers.Add(reader(0).ToString)
            listOfledgerstoTest.Add(LCase(reader(0).ToString))
        End While
        reader.Close()
        objODBC.Close()
    End Sub

    ''' <summary>
    ''' Replaces Led_Name with a drop-down column of distinct ledger names at index 2. Removing the
    ''' old column discards its cell values, so the caller must restore them afterwards. The Try
    ''' covers the case where the column does not exist yet.
    ''' </summary>
    Protected Sub addLedgcolumn()
        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try
        Dim ledgCol As New DataGridViewComboBoxColumn()
        ledgCol.HeaderText = "LedgerName"
        ledgCol.Name = "Led_Name"
        Dim Combolist As New List(Of String)
        Combolist.AddRange(ListofLedgers.Distinct())
        For cont As Integer = 0 To Combolist.Count - 1
            ' AddRange takes a ParamArray, so each call adds a single name. Distinct keeps the
            ' first-seen order of the sorted query.
            ledgCol.Items.AddRange(Combolist(cont))
        Next
        dgv_PreviewData.Columns.Insert(2, ledgCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' Same position and styling as the drop-down version, but a text column, so manual mode can
    ''' hold any typed name.
    ''' </summary>
    Sub LedgerColforExcel()
        Try
            dgv_PreviewData.Columns.Remove("Led_Name")
        Catch ex As Exception
        End Try
        Dim ledgCol As New DataGridViewTextBoxColumn()
        ledgCol.HeaderText = "LedgerName"
        ledgCol.Name = "Led_Name"
        dgv_PreviewData.Columns.Insert(2, ledgCol)
        dgv_PreviewData.Columns("Led_Name").Width = 200
        dgv_PreviewData.Columns("Led_Name").DisplayIndex = 2
        dgv_PreviewData.Columns("Led_Name").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("Led_Name").HeaderCell.Style.ForeColor = Color.Red
    End Sub

    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click
        If (MessageBox.Show("This will close the form without saving the data. Do you want to close?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
            ' Sets the form-level closeform flag before closing. FormClosing restores the same
            ' Excel settings again.
            closeform = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Hides only. The load handler shows the ledger-creation group again when some ledgers are not
    ''' found.
    ''' </summary>
    Private Sub rb_Manual_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Manual.CheckedChanged
        If rb_Manual.Checked = True Then
            grp_CreateLedgers.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Removes the VchType column before querying, so its cell values are lost. The caller must
    ''' copy them beforehand. The rebuilt drop-down column goes back at index 3 with the same look
    ''' as the ledger column.
    ''' </summary>
    Sub LoadVoucherTypes()
        ListofVoucherTypes.Clear()
        Try
            dgv_PreviewData.Columns.Remove("VchType")
        Catch ex As Exception
        End Try
        Dim objODBC As OdbcConnection = Nothing
        If IntPtr.Size = 4 Then
            objODBC = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            objODBC = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
        End If
        Dim strSQLForLed As String = "Select $Name from VoucherType order by $Name"
        Dim cmd As OdbcCommand = New OdbcCommand(strSQLForLed)
        objODBC.Open()
        cmd.Connection = objODBC
        Dim reader As OdbcDataReader = cmd.ExecuteReader()
        While reader.Read()
            ListofVoucherTypes.Add(reader(0).ToString)
        End While
        reader.Close()
        objODBC.Close()
        Dim vchCol As New DataGridViewComboBoxColumn()
        vchCol.HeaderText = "VchType"
        vchCol.Name = "VchType"
        Dim Combolist As New List(Of String)
        Combolist.AddRange(ListofVoucherTypes.Distinct())
        For cont As Integer = 0 To Combolist.Count - 1
            vchCol.Items.AddRange(Combolist(cont))
        Next
        dgv_PreviewData.Columns.Insert(3, vchCol)
        dgv_PreviewData.Columns("VchType").Width = 200
        dgv_PreviewData.Columns("VchType").DisplayIndex = 3
        dgv_PreviewData.Columns("VchType").SortMode = DataGridViewColumnSortMode.NotSortable
        dgv_PreviewData.Columns("VchType").HeaderCell.Style.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when the button becomes checked and when it becomes unchecked, so
    ''' this handler serves both modes. It first copies the current cell values because both columns
    ''' are about to be replaced.
    ''' </summary>
    Private Sub rb_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles rb_LoadTallyData.CheckedChanged
        processThread.Show("Loading...Please wait")
        Dim ListofvouchertypesToTest As New List(Of String)
        Dim LedgerNameList As New List(Of Object)
        Try
            ' If the column does not exist, the query throws and the list stays empty, so later
            ' write-back loops do nothing.
            LedgerNameList = (From row As DataGridViewRow In dgv_PreviewData.Rows.Cast(Of DataGridViewRow)() Select row.Cells("Led_Name").Value).ToList()
        Catch ex As Exception
        End Try

        Dim Vouchertypelist As New List(Of Object)
        Try
            Vouchertypelist = (From row As DataGridViewRow In dgv_PreviewData.Rows.Cast(Of DataGridViewRow)() Select row.Cells("VchType").Value).ToList()
        Catch ex As Exception
        End Try
        Dim count As Integer = 0
        Dim ledgercounttoaddASnonavlbl As Integer = 0

        If rb_LoadTallyData.Checked = True Then
            rb_NewWB.Visible = True
            Try
                CheckIfTallyOpen()
                ' CheckIfTallyOpen sets TallyNtOpen. "Yes" switches to manual mode without loading
                ' anything.
                If (TallyNtOpen = "Yes") Then
                    rb_Manual.Checked = True
                Else
                    LoadVoucherTypes()
                    ' Only the first row's voucher type is tested. If Vouchertypelist is empty,
                    ' indexing item 0 throws and the outer Catch handles it. The loop repeats
                    ' until that type exists. Yes opens the creation dialog pre-filled with the
                    ' name and then reloads the types. No reverts to a text column, restores the
                    ' values and leaves.
                    While Not ListofVoucherTypes.Contains(Vouchertypelist(0).ToString)
                        If (MessageBox.Show("Voucher Type is not available in Tally. Do you want to create the voucher type?", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then
                            Dim FrmInpgrpsalesacc As New Frm_Input_VoucherTypes
                            FrmInpgrpsalesacc.Text = "Create Voucher Types"
                            FrmInpgrpsalesacc.Type = "Create"
                            FrmInpgrpsalesacc.txt_VoucherTypeName.Text = Vouchertypelist(0).ToString
                            FrmInpgrpsalesacc.ShowDialog()
                            FrmInpgrpsalesacc.Dispose()

                        Else
                            processThread.Show("Reloading data...Please wait")
                            rb_Manual.Checked = True
                            VoucherColforExcel()
                            Try
                                For r As Integer = 0 To Vouchertypelist.Count - 1
                                    dgv_PreviewData.Rows.Item(r).Cells("VchType").Value = Vouchertypelist(r).ToString
                                Next
                            Catch ex As Exception
                            End Try
                            EndPrb()
                            Exit Sub
                        End If
                        ' Reloading after the dialog is what lets the loop see a newly created
                        ' voucher type. Cancelling the dialog simply asks again.
                        LoadVoucherTypes()
                    End While
                    Try
                        ' Puts the copied voucher-type values into the new drop-down column, row
                        ' by row. An error stops the remaining rows.
                        For r As Integer = 0 To Vouchertypelist.Count - 1
                            dgv_PreviewData.Rows.Item(r).Cells("VchType").Value = Vouchertypelist(r).ToString
                        Next
                    Catch ex As Exception
                    End Try
                    btn_CreateLedgers.Visible = True
                    LoadLedgers()

                    ' Matches each ledger name after trimming and lowercasing. For example, " cash
                    ' " becomes "cash". If that sits at index 5 of listOfledgerstoTest, the entry
                    ' is replaced by ListofLedgers item 5, such as "Cash", so the write-back uses
                    ' the source's spelling. A cell value of Nothing makes ToString throw, and
                    ' that row is neither counted nor highlighted.
                    For index As Integer = 0 To LedgerNameList.Count - 1
                        Try
                            If (listOfledgerstoTest.Contains(LCase(Trim(LedgerNameList(index).ToString)))) Then
                                count = count + 1
                                dgv_PreviewData.Rows.Item(index).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffffff")
                                Try
                                    Dim i As Integer = listOfledgerstoTest.IndexOf(LCase(Trim(LedgerNameList(index).ToString)))
                                    Dim item As String = ListofLedgers.Item(i).ToString

                                    LedgerNameList(index) = item
                                Catch ex As Exception
                                End Try
                            Else
                                ledgercounttoaddASnonavlbl = ledgercounttoaddASnonavlbl + 1
                                ' Unmatched rows get a pink background and a tooltip. Matched rows
                                ' are reset to white.
                                dgv_PreviewData.Rows.Item(index).Cells("Led_Name").Style.BackColor = ColorTranslator.FromHtml("#ffc0c0")
                                dgv_PreviewData.Rows.Item(index).Cells("Led_Name").ToolTipText = "Ledger Not available in Tally."
                            End If

                        Catch ex As Exception
                        End Try
                    Next
                    ' Any unmatched name stops here, before addLedgcolumn. The existing Led_Name
                    ' column, its values and its highlights stay as they are. Noreloadledgers
                    ' keeps the manual branch from rebuilding that column.
                    If ledgercounttoaddASnonavlbl > 0 Then
                        MessageBox.Show("The LedgerNames which are highlighted are not available in Tally.Please create the ledgers in Tally and connect to Tally.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Question)
                        Noreloadledgers = True
                        rb_Manual.Checked = True
                        grp_CreateLedgers.Visible = True
                        btn_CreateLedgers.Visible = True
                        EndPrb()
                        Exit Sub
                    Else
                        ' Only when every name matched does the ledger column become a drop-down.
                        ' The loop at the end then fills it with the corrected names.
                        addLedgcolumn()
                    End If
                End If
            Catch ex As Exception
                ' Any failure in the load path, including the connection failing to open, lands
                ' here and turns screen refresh back on.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try
        Else
            ' Manual mode: the voucher-type column becomes free text and gets its copied values
            ' back.
            VoucherColforExcel()
            Try
                For r As Integer = 0 To Vouchertypelist.Count - 1
                    dgv_PreviewData.Rows.Item(r).Cells("VchType").Value = Vouchertypelist(r).ToString
                Next
            Catch ex As Exception
            End Try
            ' After an unmatched-ledger exit, the ledger column is left untouched so the
            ' highlighted rows stay visible.
            If Noreloadledgers = True Then
                EndPrb()
                Exit Sub
            End If
            EndPrb()
            LedgerColforExcel()

        End If
        Try
            ' Writes back the trimmed ledger names. After a full match these are the source
            ' spellings. Each row has its own Try, so one bad row does not stop the others.
            For r As Integer = 0 To LedgerNameList.Count - 1
                Try
                    dgv_PreviewData.Rows.Item(r).Cells("Led_Name").Value = Trim(LedgerNameList(r).ToString)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try

        EndPrb()

    End Sub

    ''' <summary>
    ''' Returns False for Nothing and for any value whose text is empty, which includes
    ''' DBNull.Value. Whitespace-only text counts as a value.
    ''' </summary>
    Private Function CheckNotEmpty(ByVal value As Object) As Boolean
        Return value IsNot Nothing AndAlso Not String.IsNullOrEmpty(value.ToString())
    End Function
End Class
