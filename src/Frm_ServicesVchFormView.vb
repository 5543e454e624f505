' Shows one row of the voucher grid dgv_SalesVchData at a time in edit fields, lets the user
' change it, and writes it back. Indx is the row in view. LoadFormData copies that row's cells
' into the fields, SaveDataInDataGridView copies the fields back, and the next and previous
' buttons move Indx, with save-and-next also recording it in lastViewedIndex. When TallyDataConn
' is set, the ledger, cost category and cost centre fields become combos filled over ODBC from a
' local Tally data source, along with the item and unit lists. The public flags must be set before
' the form loads, because the Load handler reads them once to choose controls and tabs.
Imports System.Data.Odbc
Public Class Frm_ServicesVchFormView
    ''' <summary>
    ''' Index of the grid row now shown. It is taken from lastViewedIndex when the form object is
    ''' constructed, so a later change to lastViewedIndex does not move an already created form.
    ''' </summary>
    Public Indx As Integer = lastViewedIndex
    Public BankName As String = Nothing
    ''' <summary>
    ''' Chooses between combos filled from Tally (True) and free text boxes (False). Load,
    ''' SaveDataInDataGridView and LoadFormData all branch on it, so it must not change after the
    ''' form has loaded.
    ''' </summary>
    Public TallyDataConn As Boolean = False
    ''' <summary>
    ''' Read only at load. When all three are False, TabPage1 is removed.
    ''' </summary>
    Public CCAvailable As Boolean = False, InvAvailable As Boolean = False, BWAvailable As Boolean = False
    ''' <summary>
    ''' Sets control visibility, fills the Tally lists when connected, shows the row at Indx, and
    ''' then trims the tabs. Any exception outside the inner Try is swallowed, so a failure partway
    ''' through leaves the form half set up without a message.
    ''' </summary>
    Private Sub Frm_ServicesVchFormView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Row 0 has no predecessor, so Previous starts disabled there.
            If Indx <> 0 Then
                btn_Previous.Enabled = True
            Else
                btn_Previous.Enabled = False
            End If
            If (TallyDataConn = True) Then
                cb_LedgerName.Visible = True
                txt_LedgerName.Visible = False
            Else
                txt_LedgerName.Visible = True
                cb_LedgerName.Visible = False
            End If
            If (TallyDataConn = True) Then
                cb_LedgerName.Visible = True
                txt_LedgerName.Visible = False
                cb_CostCategory.Visible = True
                txt_CostCategory.Visible = False
                cb_CostCentres.Visible = True
                txt_CostCentres.Visible = False
                ' If a loader throws, the remaining loaders are skipped and a message is shown, but
                ' LoadFormData and the tab check still run.
                Try
                    LoadLedgers()
                    LoadCostCategory()
                    LoadCostCentres()
                    Loaditems()
                    LoadUOM()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
            Else
                txt_LedgerName.Visible = True
                cb_LedgerName.Visible = False
                cb_CostCategory.Visible = False
                lbl_CAt.Visible = True
                cb_CostCentres.Visible = False
                txt_CostCentres.Visible = True
            End If
            ' Runs after the loaders so that the combo items exist when LoadFormData selects the
            ' row's values in them.
            LoadFormData(Indx)
            ' Removing the tab does not dispose its controls. They are still filled by
            ' LoadFormData and still written back by SaveDataInDataGridView.
            If (CCAvailable = False And BWAvailable = False And InvAvailable = False) Then
                TabControl1.TabPages.Remove(TabPage1)
            End If
            ' The status is compared as text. Any value other than "True" or "False" leaves the
            ' value-date label and picker as the designer set them.
            If RctPymtFunctionSelectedStatus = "True" Then
                Label10.Visible = True
                dtp_ValueDate.Visible = True
            ElseIf RctPymtFunctionSelectedStatus = "False" Then
                Label10.Visible = False
                dtp_ValueDate.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Checks ledger, voucher type and voucher number in that order and stops at the first empty
    ''' one, so only one error icon shows at a time. It then saves the row and moves forward one
    ''' row.
    ''' </summary>
    Private Sub btn_saveAndNext_Click(sender As Object, e As EventArgs) Handles btn_saveAndNext.Click
        Try
            btn_Previous.Enabled = True
            ErrorProvider1.Clear()
            ' In connected mode this text box is hidden. It holds the row's ledger or the one
            ' picked from cb_LedgerName.
            If txt_LedgerName.Text = ("") Then
                ErrorProvider1.SetError(txt_LedgerName, "Please select/enter the Ledger name.")
                Exit Sub
            End If
            If txt_VchTypes.Text = ("") Then
                ErrorProvider1.SetError(txt_VchTypes, "Please enter Voucher type.")
                Exit Sub
            End If
            If (txt_VoucherNumber.Text = "") Then
                ErrorProvider1.SetError(txt_VoucherNumber, "Please enter Voucher number.")
                Exit Sub
            End If
            ' Saves before Indx changes, so the edits land in the row that was on screen.
            SaveDataInDataGridView(Indx)
            Try
                Dim frm As Frm_PreviewSalary = New Frm_PreviewSalary()
                frm.dgv_PreviewData = dgv_SalesVchData
            Catch ex As Exception

            End Try
            ' For example, with 5 rows a click on row 4 saves it and stays on it.
            If (Indx >= (dgv_SalesVchData.Rows.Count - 1)) Then
                Exit Sub
            End If
            ' lastViewedIndex is updated here, so a new form opened later starts on this row.
            Indx = Indx + 1
            lastViewedIndex = Indx
            LoadFormData(Indx)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes every field back into row Ind, one cell per Try. A missing column or a Nothing
    ''' selection skips only that cell, and an out-of-range Ind makes every write fail, so nothing
    ''' is stored.
    ''' </summary>
    Protected Sub SaveDataInDataGridView(ByVal Ind As Integer)
        Dim imparted As List(Of String) = New List(Of String)()
        Try
            ' CStr formats the date by the current culture, and LoadFormData parses it back with
            ' CDate under the same culture.
            dgv_SalesVchData.Rows(Ind).Cells("TrDate").Value = CStr(dtp_Date.Value)
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value = txt_LedgerName.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("VchType").Value = txt_VchTypes.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("VchNumber").Value = txt_VoucherNumber.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Debit").Value = txt_Debit.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Credit").Value = txt_Credit.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("TransType").Value = txt_TransactionType.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Narration").Value = txt_Description.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("ValueDate").Value = CStr(dtp_ValueDate.Value)
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("ChequeNo").Value = txt_insNo.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("PartyLedgerName").Value = txt_PartyLedgerName.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Address").Value = txt_Address.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("StateName").Value = txt_Statename.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Country").Value = txt_Country.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("GSTIN").Value = txt_GSTIN.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("PAN").Value = txt_PAN.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("PlaceofSupply").Value = txt_PlaceOfSupply.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CSTNo").Value = txt_CSTNo.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("VATTinNo").Value = txt_VAtTinNo.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("SupplierDate").Value = txt_SupDate.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("SupplierInvoice").Value = txt_SupInvoice.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("IsAdvanceReceipt").Value = txt_IsAdvRct.Text
        Catch ex As Exception
        End Try
        Try
            ' With no selection, SelectedItem is Nothing and ToString throws, so the cell keeps
            ' its old value.
            dgv_SalesVchData.Rows(Ind).Cells("GSTRegisterationType").Value = cb_GStRegtype.SelectedItem.ToString
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("BuyerName").Value = txt_BuyerName.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("LedgerWiseNarration").Value = txt_LedgerWiseNarration.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("EnteredBy").Value = txt_EnteredBy.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("ReferenceNo").Value = txt_ReferenceNumber.Text
        Catch ex As Exception
        End Try
        Try
            ' In connected mode these two values come from the cost combos, and no selection or
            ' the prompt entry keeps the cell's old value.
            If TallyDataConn Then
                If cb_CostCategory.SelectedIndex > 0 Then dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value = cb_CostCategory.SelectedItem.ToString
            Else
                dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value = txt_CostCategory.Text
            End If
        Catch ex As Exception
        End Try
        Try
            If TallyDataConn Then
                If cb_CostCentres.SelectedIndex > 0 Then dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value = cb_CostCentres.SelectedItem.ToString
            Else
                dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value = txt_CostCentres.Text
            End If
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CCDebit").Value = txt_CCDebit.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CCCredit").Value = txt_CCCredit.Text
        Catch ex As Exception
        End Try
        Try
            ' No ToString here, so with nothing selected the cell is set to Nothing rather than
            ' kept. LoadFormData then leaves the combo cleared.
            dgv_SalesVchData.Rows(Ind).Cells("BillType").Value = cb_BillType.SelectedItem
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("BillRefName").Value = txt_RefName.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("BWDebit").Value = txt_BillDebit.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("BWCredit").Value = txt_BillCredit.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CreditPeriod").Value = txt_CreditPeriod.Text
        Catch ex As Exception
        End Try
        Try
            ' With no selection this throws and keeps the old value. There is no index check, so
            ' in connected mode a selected prompt entry is written like any other item.
            dgv_SalesVchData.Rows(Ind).Cells("ItemName").Value = cb_ItemName.SelectedItem.ToString
        Catch ex As Exception
        End Try
        Try
            ' Like BillType, no selection stores Nothing in the cell.
            dgv_SalesVchData.Rows(Ind).Cells("UOM").Value = cb_UOM.SelectedItem
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Rate").Value = txt_Rate.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("ItemLedger").Value = txt_LedgerItem.Text
        Catch ex As Exception
        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Godown").Value = txt_godown.Text
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Every field is reset below first, so a missing cell or one holding Nothing leaves its field
    ''' blank, not the previous record's value.
    ''' </summary>
    Protected Sub LoadFormData(ByVal Ind As Integer)
        dtp_Date.Value = Today.Date
        txt_Description.Text = ""
        txt_LedgerName.Text = ""
        txt_VoucherNumber.Text = ""
        txt_VchTypes.Text = ""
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
        cb_GStRegtype.SelectedIndex = -1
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
        cb_CostCategory.SelectedIndex = -1
        cb_CostCentres.SelectedIndex = -1
        txt_CCDebit.Text = ""
        txt_CCCredit.Text = ""
        cb_BillType.SelectedIndex = -1
        txt_RefName.Text = ""
        txt_BillDebit.Text = ""
        txt_BillCredit.Text = ""
        txt_CreditPeriod.Text = ""
        cb_ItemName.SelectedIndex = -1
        cb_UOM.SelectedIndex = -1
        txt_Rate.Text = ""
        txt_LedgerItem.Text = ""
        txt_godown.Text = ""

        Try
            ' A cell that is Nothing or does not parse as a date leaves today's date from the
            ' reset above.
            dtp_Date.Value = CDate(dgv_SalesVchData.Rows(Ind).Cells("TrDate").Value.ToString)
        Catch ex As Exception
        End Try
        Try
            If TallyDataConn Then
                ' The combo shows the row's ledger, and the hidden txt_LedgerName takes it from
                ' the grid even when it is not in the list or equals the previous row's.
                cb_LedgerName.SelectedIndex = -1
                cb_LedgerName.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString
                txt_LedgerName.Text = dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString
            Else
                txt_LedgerName.Text = dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString
            End If
        Catch ex As Exception
        End Try
        Try
            txt_VchTypes.Text = dgv_SalesVchData.Rows(Ind).Cells("VchType").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_VoucherNumber.Text = dgv_SalesVchData.Rows(Ind).Cells("VchNumber").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_Debit.Text = dgv_SalesVchData.Rows(Ind).Cells("Debit").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_Credit.Text = dgv_SalesVchData.Rows(Ind).Cells("Credit").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_TransactionType.Text = dgv_SalesVchData.Rows(Ind).Cells("TransType").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_Description.Text = dgv_SalesVchData.Rows(Ind).Cells("Narration").Value.ToString
        Catch ex As Exception
        End Try
        Try
            dtp_ValueDate.Value = CDate(dgv_SalesVchData.Rows(Ind).Cells("ValueDate").Value.ToString)
        Catch ex As Exception
        End Try
        Try
            txt_insNo.Text = dgv_SalesVchData.Rows(Ind).Cells("ChequeNo").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_PartyLedgerName.Text = dgv_SalesVchData.Rows(Ind).Cells("PartyLedgerName").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_Address.Text = dgv_SalesVchData.Rows(Ind).Cells("Address").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_Statename.Text = dgv_SalesVchData.Rows(Ind).Cells("StateName").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_Country.Text = dgv_SalesVchData.Rows(Ind).Cells("Country").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_GSTIN.Text = dgv_SalesVchData.Rows(Ind).Cells("GSTIN").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_PAN.Text = dgv_SalesVchData.Rows(Ind).Cells("PAN").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_PlaceOfSupply.Text = dgv_SalesVchData.Rows(Ind).Cells("PlaceofSupply").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_CSTNo.Text = dgv_SalesVchData.Rows(Ind).Cells("CSTNo").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_VAtTinNo.Text = dgv_SalesVchData.Rows(Ind).Cells("VATTinNo").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_SupDate.Text = dgv_SalesVchData.Rows(Ind).Cells("SupplierDate").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_SupInvoice.Text = dgv_SalesVchData.Rows(Ind).Cells("SupplierInvoice").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_IsAdvRct.Text = dgv_SalesVchData.Rows(Ind).Cells("IsAdvanceReceipt").Value.ToString
        Catch ex As Exception
        End Try
        Try
            ' Assigning a string that is not among the combo's items selects nothing, so the index
            ' stays at the -1 set above.
            cb_GStRegtype.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("GSTRegisterationType").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_BuyerName.Text = dgv_SalesVchData.Rows(Ind).Cells("BuyerName").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_LedgerWiseNarration.Text = dgv_SalesVchData.Rows(Ind).Cells("LedgerWiseNarration").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_ReferenceNumber.Text = dgv_SalesVchData.Rows(Ind).Cells("ReferenceNo").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_EnteredBy.Text = dgv_SalesVchData.Rows(Ind).Cells("EnteredBy").Value.ToString
        Catch ex As Exception
        End Try
        Try
            If TallyDataConn Then
                ' A row value that is not among the Tally names leaves the combo at -1. Saving
                ' then keeps the cell's old value, because SaveDataInDataGridView only writes when
                ' the index is above 0.
                cb_CostCategory.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value.ToString
            Else
                txt_CostCategory.Text = dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value.ToString
            End If
        Catch ex As Exception
        End Try
        Try
            If TallyDataConn Then
                cb_CostCentres.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value.ToString
            Else
                txt_CostCentres.Text = dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value.ToString
            End If
        Catch ex As Exception
        End Try
        Try
            txt_CCDebit.Text = dgv_SalesVchData.Rows(Ind).Cells("CCDebit").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_CCCredit.Text = dgv_SalesVchData.Rows(Ind).Cells("CCCredit").Value.ToString
        Catch ex As Exception
        End Try
        Try
            ' BillType and UOM are matched by their text, so the stored value must equal an item
            ' in the combo's list to show as selected.
            cb_BillType.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("BillType").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_RefName.Text = dgv_SalesVchData.Rows(Ind).Cells("BillRefName").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_BillDebit.Text = dgv_SalesVchData.Rows(Ind).Cells("BWDebit").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_BillCredit.Text = dgv_SalesVchData.Rows(Ind).Cells("BWCredit").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_CreditPeriod.Text = dgv_SalesVchData.Rows(Ind).Cells("CreditPeriod").Value.ToString
        Catch ex As Exception
        End Try
        Try
            cb_ItemName.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("ItemName").Value.ToString
        Catch ex As Exception
        End Try
        Try
            cb_UOM.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("UOM").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_Rate.Text = dgv_SalesVchData.Rows(Ind).Cells("Rate").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_LedgerItem.Text = dgv_SalesVchData.Rows(Ind).Cells("ItemLedger").Value.ToString
        Catch ex As Exception
        End Try
        Try
            txt_godown.Text = dgv_SalesVchData.Rows(Ind).Cells("Godown").Value.ToString
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills cb_LedgerName with a prompt at index 0 followed by each distinct ledger name from
    ''' Tally. Handlers test SelectedIndex &gt; 0 to skip that prompt. Each call appends again, so
    ''' it is meant to run once per form. Exceptions are not caught here and reach the Load
    ''' handler's inner Try.
    ''' </summary>
    Protected Sub LoadLedgers()
        cb_LedgerName.Items.Add("----------Select Ledger Name----------")
        Dim connection As OdbcConnection = Nothing
        Dim imparted As List(Of String) = New List(Of String)
        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data sources are
        ' registered per bitness, so each case names its own DSN.
        If (4 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf (8 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        ' Uses the Tally ODBC query form, where $Name is the name field of each Ledger object,
        ' sorted by name.
        Dim queryString As String = "Select $Name from Ledger order by $Name"
        Dim command As OdbcCommand = New OdbcCommand(queryString)
        ' If the DSN or Tally is unavailable, Open throws. The prompt entry has already been
        ' added, so the combo is left holding only the prompt.
        connection.Open()
        command.Connection = connection
        Dim reader As OdbcDataReader = command.ExecuteReader()

        Do While reader.Read()
            imparted.Add(reader(0).ToString)
        Loop
        reader.Close()
        connection.Close()
        Dim impartedDistinct As List(Of String) = New List(Of String)()
        ' Distinct drops repeated names, so each one appears once in the combo.
        impartedDistinct.AddRange(imparted.Distinct)
        For i = 0 To impartedDistinct.Count - 1
            cb_LedgerName.Items.Add(impartedDistinct(i).ToString)
        Next
    End Sub
    ''' <summary>
    ''' Same pattern as LoadLedgers, filling cb_CostCategory from Tally's CostCategory names. If
    ''' LoadLedgers threw, this is never reached during Load.
    ''' </summary>
    Protected Sub LoadCostCategory()
        cb_CostCategory.Items.Add("----------Select Cost Category----------")
        Dim connection As OdbcConnection = Nothing
        Dim imparted As List(Of String) = New List(Of String)
        If (4 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf (8 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim queryString As String = "Select $Name from CostCategory order by $Name"
        Dim command As OdbcCommand = New OdbcCommand(queryString)
        connection.Open()
        command.Connection = connection
        Dim reader As OdbcDataReader = command.ExecuteReader()

        Do While reader.Read()
            imparted.Add(reader(0).ToString)
        Loop
        reader.Close()
        connection.Close()
        Dim impartedDistinct As List(Of String) = New List(Of String)()
        impartedDistinct.AddRange(imparted.Distinct)
        For i = 0 To impartedDistinct.Count - 1
            cb_CostCategory.Items.Add(impartedDistinct(i).ToString)
        Next
    End Sub
    ''' <summary>
    ''' Same pattern, filling cb_CostCentres with names read from CostCentreBreakUp.
    ''' </summary>
    Protected Sub LoadCostCentres()
        cb_CostCentres.Items.Add("----------Select Cost Centre----------")
        Dim connection As OdbcConnection = Nothing
        Dim imparted As List(Of String) = New List(Of String)
        If (4 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf (8 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim queryString As String = "Select $Name from CostCentreBreakUp order by $Name"
        Dim command As OdbcCommand = New OdbcCommand(queryString)
        connection.Open()
        command.Connection = connection
        Dim reader As OdbcDataReader = command.ExecuteReader()

        Do While reader.Read()
            imparted.Add(reader(0).ToString)
        Loop
        reader.Close()
        connection.Close()
        Dim impartedDistinct As List(Of String) = New List(Of String)()
        impartedDistinct.AddRange(imparted.Distinct)
        For i = 0 To impartedDistinct.Count - 1
            cb_CostCentres.Items.Add(impartedDistinct(i).ToString)
        Next
    End Sub
    ''' <summary>
    ''' Same pattern, filling cb_ItemName with StockItem names. The item combo has no text box twin,
    ''' so in disconnected mode it stays empty.
    ''' </summary>
    Protected Sub Loaditems()
        cb_ItemName.Items.Add("----------Select Item Name----------")
        Dim connection As OdbcConnection = Nothing
        Dim imparted As List(Of String) = New List(Of String)
        If (4 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf (8 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim queryString As String = "Select $Name from StockItem order by $Name"
        Dim command As OdbcCommand = New OdbcCommand(queryString)
        connection.Open()
        command.Connection = connection
        Dim reader As OdbcDataReader = command.ExecuteReader()

        Do While reader.Read()
            imparted.Add(reader(0).ToString)
        Loop
        reader.Close()
        connection.Close()
        Dim impartedDistinct As List(Of String) = New List(Of String)()
        impartedDistinct.AddRange(imparted.Distinct)
        For i = 0 To impartedDistinct.Count - 1
            cb_ItemName.Items.Add(impartedDistinct(i).ToString)
        Next
    End Sub
    ''' <summary>
    ''' Same pattern, filling cb_UOM with Unit names. It is the last loader, so it is skipped
    ''' whenever any earlier one throws.
    ''' </summary>
    Protected Sub LoadUOM()
        cb_UOM.Items.Add("----------Select UOM----------")
        Dim connection As OdbcConnection = Nothing
        Dim imparted As List(Of String) = New List(Of String)
        If (4 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf (8 = IntPtr.Size) Then
            connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim queryString As String = "Select $Name from Unit order by $Name"
        Dim command As OdbcCommand = New OdbcCommand(queryString)
        connection.Open()
        command.Connection = connection
        Dim reader As OdbcDataReader = command.ExecuteReader()

        Do While reader.Read()
            imparted.Add(reader(0).ToString)
        Loop
        reader.Close()
        connection.Close()
        Dim impartedDistinct As List(Of String) = New List(Of String)()
        impartedDistinct.AddRange(imparted.Distinct)
        For i = 0 To impartedDistinct.Count - 1
            cb_UOM.Items.Add(impartedDistinct(i).ToString)
        Next
    End Sub
    ''' <summary>
    ''' Closes without saving. Field edits not yet written by save-and-next are lost, while rows
    ''' already saved stay in the grid.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Steps back one row without saving the current fields. Unlike save-and-next, it leaves
    ''' lastViewedIndex unchanged.
    ''' </summary>
    Private Sub btn_Previous_Click(sender As Object, e As EventArgs) Handles btn_Previous.Click
        Try
            Indx = Indx - 1
            LoadFormData(Indx)
            ' Disabling at row 0 keeps Indx from going negative. A negative Indx would make every
            ' read in LoadFormData fail and leave all fields blank.
            If (Indx = 0) Then
                btn_Previous.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Keeps the hidden txt_LedgerName in step with the combo, because validation and saving read
    ''' only the text box.
    ''' </summary>
    Private Sub cb_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LedgerName.SelectedIndexChanged
        ErrorProvider1.Clear()
        Try
            ' A cleared selection or the prompt leaves the text box unchanged.
            If (cb_LedgerName.SelectedIndex > 0) Then
                txt_LedgerName.Text = cb_LedgerName.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cb_VoucherType_SelectedIndexChanged(sender As Object, e As EventArgs)
        ErrorProvider1.Clear()
    End Sub
    ''' <summary>
    ''' ErrorProvider1.Clear removes every error icon, so typing in any of these three boxes clears
    ''' the error shown on another field too. Loading a row sets these texts as well, which fires
    ''' this handler and clears errors in the same way.
    ''' </summary>
    Private Sub txt_Credit_TextChanged(sender As Object, e As EventArgs) Handles txt_Credit.TextChanged
        ErrorProvider1.Clear()
    End Sub
    Private Sub txt_Debit_TextChanged(sender As Object, e As EventArgs) Handles txt_Debit.TextChanged
        ErrorProvider1.Clear()
    End Sub
    Private Sub txt_VoucherNumber_TextChanged(sender As Object, e As EventArgs) Handles txt_VoucherNumber.TextChanged
        ErrorProvider1.Clear()
    End Sub
End Class
