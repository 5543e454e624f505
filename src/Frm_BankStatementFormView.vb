' Shows one row of the grid dgv_BankData at a time as an editable form, with Previous and Save and
' Next buttons moving through the rows by the index Indx. LoadFormData copies a row's cells into
' the controls and SaveDataInDataGridView copies them back, each cell in its own Try so one bad
' column never stops the rest. When TallyDataConn is set, Load fills the ledger, cost category and
' cost centre combo boxes from an ODBC source, and their SelectedIndexChanged handlers copy picks
' into hidden text boxes, which are what gets saved. The public fields must be set before the form
' loads, because Load reads them then.
Imports System.Data.Odbc
Imports WINCER_GRD
Public Class Frm_BankStatementFormView
    ''' <summary>
    ''' Set from the shared lastViewedIndex when the form is constructed, so a new form opens at the
    ''' row where Save and Next last stopped.
    ''' </summary>
    Public Indx As Integer = lastViewedIndex
    ''' <summary>
    ''' Save and Next steps over a row whose Led_Name equals this value.
    ''' </summary>
    Public BankName As String = Nothing
    ''' <summary>
    ''' When True, ledger, cost category and cost centre are picked from combo boxes filled over
    ''' ODBC; when False, they are typed into text boxes. Load and LoadFormData both branch on it.
    ''' </summary>
    Public TallyDataConn As Boolean = False
    ''' <summary>
    ''' Together with BWAvailable, decides in Load whether TabPage1 stays; the page is removed only
    ''' when both are False.
    ''' </summary>
    Public CCAvailable As Boolean = False
    Public BWAvailable As Boolean = False
    Private Sub Frm_BankStatementFormView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Row 0 has no row before it, so Previous starts disabled there.
            If Indx <> 0 Then
                btn_Previous.Enabled = True
            Else
                btn_Previous.Enabled = False
            End If

            ' The text boxes are what gets saved in both modes; in this mode they are hidden and
            ' fed by the combos' SelectedIndexChanged handlers.
            If TallyDataConn Then
                cb_LedgerName.Visible = True
                txt_LedgerName.Visible = False
                cb_CostCategory.Visible = True
                txt_CostCategory.Visible = False
                cb_CostCentres.Visible = True
                txt_CostCentres.Visible = False

                ' If a loader throws, the remaining loaders are skipped and a message is shown, but
                ' LoadFormData and the steps after it still run.
                Try
                    LoadLedgers()
                    LoadCostCategory()
                    LoadCostCentres()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Else
                ' Text entry mode: ledger and cost centre are typed directly, the cost category
                ' combo is hidden and lbl_CAt is shown.
                txt_LedgerName.Visible = True
                cb_LedgerName.Visible = False
                cb_CostCategory.Visible = False
                lbl_CAt.Visible = True
                cb_CostCentres.Visible = False
                txt_CostCentres.Visible = True
            End If

            ' Runs after the combos are filled, so LoadFormData can select the row's ledger, cost
            ' category and cost centre in them.
            LoadFormData(Indx)

            If CCAvailable = False And BWAvailable = False Then
                ' Once removed here, the page stays gone for the life of this form, even if the
                ' two flags change later.
                TabControl1.TabPages.Remove(TabPage1)
            End If
            ' Any value other than Yes or No leaves the value date controls as the designer set
            ' them. The value date cell is saved in either case.
            If CashAndBankWithValueDate = "Yes" Then
                Label9.Visible = True
                dtp_ValueDate.Visible = True
            ElseIf CashAndBankWithValueDate = "No" Then
                Label9.Visible = False
                dtp_ValueDate.Visible = False
            End If
            Me.TopMost = True
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btn_saveAndNext_Click(sender As Object, e As EventArgs) Handles btn_saveAndNext.Click
        Try
            btn_Previous.Enabled = True
            ' Old error marks are cleared, so at most one control is marked after this click: the
            ' checks run in order, stop at the first failure and save nothing.
            ErrorProvider1.Clear()
            If txt_LedgerName.Text = "" Then
                ErrorProvider1.SetError(txt_LedgerName, "Please select/enter the Ledger name.")
                Exit Sub
            ElseIf cb_VoucherType.SelectedItem = "-------------Select Voucher Type-------------" Then
                ErrorProvider1.SetError(cb_VoucherType, "Please select Voucher type.")
                Exit Sub
            ElseIf txt_VoucherNumber.Text = "" Then
                ErrorProvider1.SetError(txt_VoucherNumber, "Please enter Voucher number.")
                Exit Sub
            ElseIf txt_Debit.Text = "" And txt_Credit.Text = "" Then
                If cb_VoucherType.SelectedItem = "Payment" Then
                    ErrorProvider1.SetError(txt_Debit, "Please enter the amount.")
                    Exit Sub
                ElseIf cb_VoucherType.SelectedItem = "Receipt" Then
                    ErrorProvider1.SetError(txt_Credit, "Please enter the amount.")
                    Exit Sub
                End If
            End If

            ' The current row is written back before moving, so it is saved even when it is the
            ' last row.
            SaveDataInDataGridView(Indx)
            Try
                ' A new Frm_BankStatement gets dgv_BankData through its
                ' dgv_BankStatementTemplateStructure member; an error here is ignored and the move
                ' still happens.
                Dim F As New Frm_BankStatement
                F.dgv_BankStatementTemplateStructure = dgv_BankData
            Catch ex As Exception

            End Try

            ' Example: with 10 rows, a click on row 9 (Rows.Count - 1) saves it and stays on it.
            If Indx >= dgv_BankData.Rows.Count - 1 Then
                Exit Sub
            End If

            Indx = Indx + 1
            ' Within this form, only Save and Next writes lastViewedIndex, which sets the starting
            ' Indx of the next form.
            lastViewedIndex = Indx

            ' Rows whose ledger equals BankName are stepped over, but only one at a time. When that
            ' row is the last one, the row just saved stays shown.
            If dgv_BankData.Rows(Indx).Cells("Led_Name").Value = BankName Then
                If Indx = dgv_BankData.Rows.Count - 1 Then
                    Indx = Indx - 1
                Else
                    Indx = Indx + 1
                End If
                lastViewedIndex = Indx
            End If
            ' The new row is only loaded here; it is written back on the next Save and Next.
            LoadFormData(Indx)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies every control back into row Ind by column name. A missing column or a control with no
    ''' selection skips only that cell, and an out-of-range Ind makes every write fail, so the grid
    ''' stays unchanged.
    ''' </summary>
    Protected Sub SaveDataInDataGridView(ByVal Ind As Integer)
        Dim StrArray As New List(Of String)
        Try
            ' Dates are stored as text through CStr in the current culture's format, and
            ' LoadFormData parses them back with CType under the same culture.
            dgv_BankData.Rows(Ind).Cells("TrDate").Value = CStr(dtp_Date.Value)
        Catch ex As Exception

        End Try
        Try
            ' Reads the text box, not the combo: in combo mode the text box holds the last real
            ' pick or the value loaded from the grid.
            dgv_BankData.Rows(Ind).Cells("Led_Name").Value = txt_LedgerName.Text
        Catch ex As Exception

        End Try
        Try
            ' With nothing selected, SelectedItem is Nothing and ToString throws, so the cell
            ' keeps its old value.
            dgv_BankData.Rows(Ind).Cells("VchType").Value = cb_VoucherType.SelectedItem.ToString
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("VchNumber").Value = txt_VoucherNumber.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("Debit").Value = txt_Debit.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("Credit").Value = txt_Credit.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("TransType").Value = txt_TransactionType.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("Narration").Value = txt_Description.Text
        Catch ex As Exception

        End Try
        Try
            ' Written even when the value date controls are hidden; then it holds what
            ' LoadFormData set, which is today's date when the cell did not parse.
            dgv_BankData.Rows(Ind).Cells("ValueDate").Value = CStr(dtp_ValueDate.Value)
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("ChequeNo").Value = txt_insNo.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("PartyLedgerName").Value = txt_PartyLedgerName.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("Address").Value = txt_Address.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("StateName").Value = txt_Statename.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("Country").Value = txt_Country.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("GSTIN").Value = txt_GSTIN.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("PAN").Value = txt_PAN.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("PlaceofSupply").Value = txt_PlaceOfSupply.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("CSTNo").Value = txt_CSTNo.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("VATTinNo").Value = txt_VAtTinNo.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("SupplierDate").Value = txt_SupDate.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("SupplierInvoice").Value = txt_SupInvoice.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("IsAdvanceReceipt").Value = txt_IsAdvRct.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("GSTRegisterationType").Value = txt_GSTRegType.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("BuyerName").Value = txt_BuyerName.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("LedgerWiseNarration").Value = txt_LedgerWiseNarration.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("EnteredBy").Value = txt_EnteredBy.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("ReferenceNo").Value = txt_ReferenceNumber.Text
        Catch ex As Exception

        End Try
        Try
            ' Like the ledger, cost category and cost centre come from the text boxes that the
            ' combo handlers keep in step.
            dgv_BankData.Rows(Ind).Cells("CostCategory").Value = txt_CostCategory.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("CostCentre").Value = txt_CostCentres.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("CCDebit").Value = txt_CCDebit.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("CCCredit").Value = txt_CCCredit.Text
        Catch ex As Exception

        End Try
        Try
            ' Stores the selected object itself, not its text; with no selection this writes
            ' Nothing, and LoadFormData then leaves the bill type unselected.
            dgv_BankData.Rows(Ind).Cells("BillType").Value = cb_BillType.SelectedItem
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("BillRefName").Value = txt_RefName.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("BWDebit").Value = txt_BillDebit.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("BWCredit").Value = txt_BillCredit.Text
        Catch ex As Exception

        End Try
        Try
            dgv_BankData.Rows(Ind).Cells("CreditPeriod").Value = txt_CreditPeriod.Text
        Catch ex As Exception

        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Every field is reset here first, so a missing cell or one holding Nothing leaves its field
    ''' blank, not the previous row's value.
    ''' </summary>
    Protected Sub LoadFormData(ByVal Ind As Integer)
        ' Today's date is what both pickers show when a date cell is empty or cannot be parsed.
        dtp_Date.Value = Today.Date
        txt_Description.Text = ""
        txt_LedgerName.Text = ""
        txt_VoucherNumber.Text = ""
        ' Index 0 is the fallback voucher type: setting SelectedItem later to a value the list
        ' lacks leaves this selection in place.
        cb_VoucherType.SelectedIndex = 0
        ' Setting these texts raises their TextChanged handlers, which clear ErrorProvider1, so
        ' loading a row removes any error marks.
        txt_Debit.Text = ""
        txt_Credit.Text = ""
        txt_Debit.Enabled = True
        txt_Credit.Enabled = True
        txt_TransactionType.Text = ""
        txt_insNo.Text = ""
        dtp_ValueDate.Value = Today.Date
        txt_Statename.Text = ""
        txt_PartyLedgerName.Text = ""
        txt_Country.Text = ""
        txt_GSTIN.Text = ""
        txt_PAN.Text = ""
        txt_GSTRegType.Text = ""
        txt_IsAdvRct.Text = ""
        txt_Address.Text = ""
        txt_BuyerName.Text = ""
        txt_CSTNo.Text = ""
        txt_VAtTinNo.Text = ""
        txt_ReferenceNumber.Text = ""
        txt_SupDate.Text = ""
        txt_SupInvoice.Text = ""
        txt_PlaceOfSupply.Text = ""
        txt_LedgerWiseNarration.Text = ""
        txt_EnteredBy.Text = ""
        txt_CostCategory.Text = ""
        txt_CostCentres.Text = ""
        ' Set to -1, not 0, so an unlisted cost category or centre shows no selection instead of
        ' the placeholder.
        cb_CostCategory.SelectedIndex = -1
        cb_CostCentres.SelectedIndex = -1
        txt_CCDebit.Text = ""
        txt_CCCredit.Text = ""
        cb_BillType.SelectedIndex = -1
        txt_RefName.Text = ""
        txt_BillDebit.Text = ""
        txt_BillCredit.Text = ""
        txt_CreditPeriod.Text = ""

        Try
            ' CType parses the text with the current culture; a blank cell throws here and today's
            ' date stays.
            dtp_Date.Value = CType(dgv_BankData.Rows(Ind).Cells("TrDate").Value.ToString, Date)
        Catch ex As Exception

        End Try
        Try
            If TallyDataConn Then
                ' The combo shows the row's ledger, and the hidden txt_LedgerName takes it from
                ' the grid even when it is not in the list or equals the previous row's.
                cb_LedgerName.SelectedIndex = -1
                ' Setting SelectedItem raises cb_LedgerName_SelectedIndexChanged, which clears
                ' ErrorProvider1 and may write txt_LedgerName before the next line sets it again.
                cb_LedgerName.SelectedItem = dgv_BankData.Rows(Ind).Cells("Led_Name").Value.ToString
                txt_LedgerName.Text = dgv_BankData.Rows(Ind).Cells("Led_Name").Value.ToString
            Else
                txt_LedgerName.Text = dgv_BankData.Rows(Ind).Cells("Led_Name").Value.ToString
            End If
        Catch ex As Exception

        End Try


        Try
            ' The cell text must equal a list item exactly to be selected.
            cb_VoucherType.SelectedItem = dgv_BankData.Rows(Ind).Cells("VchType").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_VoucherNumber.Text = dgv_BankData.Rows(Ind).Cells("VchNumber").Value.ToString
        Catch ex As Exception

        End Try
        Try
            ' A DBNull cell gives an empty string through ToString, while Nothing throws; both end
            ' with the field blank.
            txt_Debit.Text = dgv_BankData.Rows(Ind).Cells("Debit").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_Credit.Text = dgv_BankData.Rows(Ind).Cells("Credit").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_TransactionType.Text = dgv_BankData.Rows(Ind).Cells("TransType").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_Description.Text = dgv_BankData.Rows(Ind).Cells("Narration").Value.ToString
        Catch ex As Exception

        End Try
        Try
            dtp_ValueDate.Value = CType(dgv_BankData.Rows(Ind).Cells("ValueDate").Value.ToString, Date)
        Catch ex As Exception

        End Try
        Try
            txt_insNo.Text = dgv_BankData.Rows(Ind).Cells("ChequeNo").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_PartyLedgerName.Text = dgv_BankData.Rows(Ind).Cells("PartyLedgerName").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_Address.Text = dgv_BankData.Rows(Ind).Cells("Address").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_Statename.Text = dgv_BankData.Rows(Ind).Cells("StateName").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_Country.Text = dgv_BankData.Rows(Ind).Cells("Country").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_GSTIN.Text = dgv_BankData.Rows(Ind).Cells("GSTIN").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_PAN.Text = dgv_BankData.Rows(Ind).Cells("PAN").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_PlaceOfSupply.Text = dgv_BankData.Rows(Ind).Cells("PlaceofSupply").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_CSTNo.Text = dgv_BankData.Rows(Ind).Cells("CSTNo").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_VAtTinNo.Text = dgv_BankData.Rows(Ind).Cells("VATTinNo").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_SupDate.Text = dgv_BankData.Rows(Ind).Cells("SupplierDate").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_SupInvoice.Text = dgv_BankData.Rows(Ind).Cells("SupplierInvoice").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_IsAdvRct.Text = dgv_BankData.Rows(Ind).Cells("IsAdvanceReceipt").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_GSTRegType.Text = dgv_BankData.Rows(Ind).Cells("GSTRegisterationType").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_BuyerName.Text = dgv_BankData.Rows(Ind).Cells("BuyerName").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_LedgerWiseNarration.Text = dgv_BankData.Rows(Ind).Cells("LedgerWiseNarration").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_ReferenceNumber.Text = dgv_BankData.Rows(Ind).Cells("ReferenceNo").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_EnteredBy.Text = dgv_BankData.Rows(Ind).Cells("EnteredBy").Value.ToString
        Catch ex As Exception

        End Try
        Try
            If TallyDataConn Then
                ' The combo handler copies the pick into txt_CostCategory, then the next line sets
                ' it from the grid, so a category missing from the list is still kept.
                cb_CostCategory.SelectedItem = dgv_BankData.Rows(Ind).Cells("CostCategory").Value.ToString
                txt_CostCategory.Text = dgv_BankData.Rows(Ind).Cells("CostCategory").Value.ToString
            Else
                txt_CostCategory.Text = dgv_BankData.Rows(Ind).Cells("CostCategory").Value.ToString
            End If
        Catch ex As Exception

        End Try
        Try
            If TallyDataConn Then
                cb_CostCentres.SelectedItem = dgv_BankData.Rows(Ind).Cells("CostCentre").Value.ToString
                txt_CostCentres.Text = dgv_BankData.Rows(Ind).Cells("CostCentre").Value.ToString
            Else
                txt_CostCentres.Text = dgv_BankData.Rows(Ind).Cells("CostCentre").Value.ToString
            End If
        Catch ex As Exception

        End Try

        Try
            txt_CCDebit.Text = dgv_BankData.Rows(Ind).Cells("CCDebit").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_CCCredit.Text = dgv_BankData.Rows(Ind).Cells("CCCredit").Value.ToString
        Catch ex As Exception

        End Try
        Try
            ' A Nothing cell, as written when no bill type was chosen, throws at ToString and
            ' leaves the -1 set by the reset.
            cb_BillType.SelectedItem = dgv_BankData.Rows(Ind).Cells("BillType").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_RefName.Text = dgv_BankData.Rows(Ind).Cells("BillRefName").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_BillDebit.Text = dgv_BankData.Rows(Ind).Cells("BWDebit").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_BillCredit.Text = dgv_BankData.Rows(Ind).Cells("BWCredit").Value.ToString
        Catch ex As Exception

        End Try
        Try
            txt_CreditPeriod.Text = dgv_BankData.Rows(Ind).Cells("CreditPeriod").Value.ToString
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fills cb_LedgerName with the ledger names returned by the ODBC source, after a placeholder
    ''' at index 0 that the SelectedIndex &gt; 0 checks in the handlers skip. Items are added to
    ''' what is already there. Any ODBC error goes up to Load, which shows it.
    ''' </summary>
    Protected Sub LoadLedgers()
        cb_LedgerName.Items.Add("----------Select Ledger Name----------")
        Dim connString As OdbcConnection = Nothing
        Dim LedName As New List(Of String)
        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches the
        ' process; for any other size connString stays Nothing and Open throws.
        If IntPtr.Size = 4 Then
            connString = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            connString = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim QueryStr As String = "Select $Name from Ledger order by $Name"
        Dim com As New OdbcCommand(QueryStr)

        connString.Open()
        com.Connection = connString
        Dim reader As OdbcDataReader = com.ExecuteReader()
        While reader.Read()
            LedName.Add(reader.Item(0).ToString)
        End While
        reader.Close()
        connString.Close()
        Dim uniques = New List(Of String)
        ' Distinct keeps the first occurrence of each name in input order, so the query's sorted
        ' order survives and duplicates drop out.
        uniques.AddRange(LedName.Distinct)

        For filter As Integer = 0 To uniques.Count - 1
            cb_LedgerName.Items.Add(uniques(filter).ToString)
        Next
    End Sub

    ''' <summary>
    ''' Same steps as LoadLedgers, filling cb_CostCategory with cost category names.
    ''' </summary>
    Protected Sub LoadCostCategory()
        cb_CostCategory.Items.Add("----------Select Cost Category----------")
        Dim connString As OdbcConnection = Nothing
        Dim LedName As New List(Of String)
        If IntPtr.Size = 4 Then
            connString = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            connString = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim QueryStr As String = "Select $Name from CostCategory order by $Name"
        Dim com As New OdbcCommand(QueryStr)

        connString.Open()
        com.Connection = connString
        Dim reader As OdbcDataReader = com.ExecuteReader()
        While reader.Read()
            LedName.Add(reader.Item(0).ToString)
        End While
        reader.Close()
        connString.Close()
        Dim uniques = New List(Of String)
        uniques.AddRange(LedName.Distinct)

        For filter As Integer = 0 To uniques.Count - 1
            cb_CostCategory.Items.Add(uniques(filter).ToString)
        Next
    End Sub

    ''' <summary>
    ''' Same steps as LoadLedgers, filling cb_CostCentres with names read from CostCentreBreakUp.
    ''' </summary>
    Protected Sub LoadCostCentres()
        cb_CostCentres.Items.Add("----------Select Cost Centre----------")
        Dim connString As OdbcConnection = Nothing
        Dim LedName As New List(Of String)
        If IntPtr.Size = 4 Then
            connString = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            connString = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim QueryStr As String = "Select $Name from CostCentreBreakUp order by $Name"
        Dim com As New OdbcCommand(QueryStr)

        connString.Open()
        com.Connection = connString
        Dim reader As OdbcDataReader = com.ExecuteReader()
        While reader.Read()
            LedName.Add(reader.Item(0).ToString)
        End While
        reader.Close()
        connString.Close()
        Dim uniques = New List(Of String)
        uniques.AddRange(LedName.Distinct)

        For filter As Integer = 0 To uniques.Count - 1
            cb_CostCentres.Items.Add(uniques(filter).ToString)
        Next
    End Sub

    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves back one row without saving, so edits on the current row are lost; unlike Save and
    ''' Next it neither steps over BankName rows nor updates lastViewedIndex.
    ''' </summary>
    Private Sub btn_Previous_Click(sender As Object, e As EventArgs) Handles btn_Previous.Click
        Try
            Indx = Indx - 1
            LoadFormData(Indx)
            ' Disabling the button at row 0 keeps Indx from going below zero through this handler.
            If Indx = 0 Then
                btn_Previous.Enabled = False
            End If
        Catch ex As Exception

        End Try
        Exit Sub

    End Sub

    Private Sub cb_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LedgerName.SelectedIndexChanged
        ' Clears error marks as soon as a ledger is picked.
        ErrorProvider1.Clear()
        Try
            ' A cleared selection or the placeholder leaves the text box unchanged.
            If cb_LedgerName.SelectedIndex > 0 Then
                txt_LedgerName.Text = cb_LedgerName.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' This handler and the next three only clear error marks, so any edit to the voucher fields
    ''' removes the mark set by Save and Next.
    ''' </summary>
    Private Sub cb_VoucherType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_VoucherType.SelectedIndexChanged
        ErrorProvider1.Clear()
        Exit Sub
    End Sub

    Private Sub txt_Credit_TextChanged(sender As Object, e As EventArgs) Handles txt_Credit.TextChanged
        ErrorProvider1.Clear()
        Exit Sub
    End Sub

    Private Sub txt_Debit_TextChanged(sender As Object, e As EventArgs) Handles txt_Debit.TextChanged
        ErrorProvider1.Clear()
        Exit Sub
    End Sub

    Private Sub txt_VoucherNumber_TextChanged(sender As Object, e As EventArgs) Handles txt_VoucherNumber.TextChanged
        ErrorProvider1.Clear()
        Exit Sub
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_TransType.SelectedIndexChanged
        Try
            ' Nothing and an empty item both compare equal to the empty string here, so they leave
            ' txt_TransactionType unchanged.
            If cb_TransType.SelectedItem <> "" Then
                txt_TransactionType.Text = cb_TransType.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same rule as the ledger combo: the placeholder at index 0 or a cleared selection leaves
    ''' txt_CostCategory unchanged.
    ''' </summary>
    Private Sub cb_CostCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CostCategory.SelectedIndexChanged
        ErrorProvider1.Clear()
        Try
            If cb_CostCategory.SelectedIndex > 0 Then
                txt_CostCategory.Text = cb_CostCategory.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' Feeds txt_CostCentres, which SaveDataInDataGridView reads, under the same index greater than
    ''' 0 rule.
    ''' </summary>
    Private Sub cb_CostCentres_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CostCentres.SelectedIndexChanged
        ErrorProvider1.Clear()
        Try
            If cb_CostCentres.SelectedIndex > 0 Then
                txt_CostCentres.Text = cb_CostCentres.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
        Exit Sub
    End Sub
End Class
