' Lets a user step through the rows of dgv_SalesVchData one at a time and edit each row in text
' boxes and combo boxes. LoadFormData resets every editor and then fills it from row Indx.
' SaveDataInDataGridView writes the editors back into that same row, using column names. Indx is
' the shared cursor: Save & Next saves, moves forward and stores the position in
' GlobalVariable1.lastViewedIndex, while Previous moves back without saving. When TallyDataConn is
' set, combo boxes filled by ODBC queries stand in for the ledger, cost category and cost centre
' text boxes. Their SelectedIndexChanged handlers copy each choice into the hidden text boxes,
' which are what gets validated and saved.
Imports System.Data.Odbc

Public Class Frm_SalesVchFormView
    ''' <summary>
    ''' Zero-based row index into dgv_SalesVchData, shared by load and save. It is taken from
    ''' GlobalVariable1.lastViewedIndex when the form instance is built, so a new form opens on the
    ''' last row saved through Save &amp; Next. Previous changes it but does not write it back to
    ''' the global.
    ''' </summary>
    Public Indx As Integer = GlobalVariable1.lastViewedIndex
    Public BankName As String = Nothing
    ''' <summary>
    ''' Read in Load and on every LoadFormData call. It has to be set before the form loads, or the
    ''' free-text boxes are used and the lookup combo boxes stay empty.
    ''' </summary>
    Public TallyDataConn As Boolean = False
    ''' <summary>
    ''' This flag and the two below it are only read in Load. When all three are False, TabPage1 is
    ''' removed from the tab control.
    ''' </summary>
    Public CCAvailable As Boolean = False
    Public InvAvailable As Boolean = False
    Public BWAvailable As Boolean = False

    ''' <summary>
    ''' The order matters here. The lookup combo boxes must be filled before LoadFormData runs,
    ''' because LoadFormData selects each row's values by matching list items, and an empty list has
    ''' nothing to match. Any error outside the inner Try is swallowed, so the form still opens,
    ''' possibly half filled.
    ''' </summary>
    Private Sub Frm_SalesVchFormView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Row 0 has no row before it, so Previous starts disabled there.
            If Indx <> 0 Then
                Me.btn_Previous.Enabled = True
            Else
                Me.btn_Previous.Enabled = False
            End If

            ' In lookup mode the text boxes are hidden but still used: the combo handlers copy
            ' selections into them, and SaveDataInDataGridView reads only the text boxes for
            ' ledger, cost category and cost centre.
            If TallyDataConn = True Then

                Me.cb_LedgerName.Visible = True
                Me.txt_LedgerName.Visible = False
                Me.cb_CostCategory.Visible = True
                Me.txt_CostCategory.Visible = False
                Me.cb_CostCentres.Visible = True
                Me.txt_CostCentres.Visible = False
                ' Each loader opens its own ODBC connection. If any of them throws, the remaining
                ' loaders are skipped and a message is shown, but LoadFormData and the tab check
                ' still run.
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
                Me.txt_LedgerName.Visible = True
                Me.cb_LedgerName.Visible = False
                Me.cb_CostCategory.Visible = False
                Me.txt_CostCategory.Visible = True
                Me.cb_CostCentres.Visible = False
                Me.txt_CostCentres.Visible = True
            End If

            ' This fills the editors from the current row whether or not the lookups loaded. If a
            ' loader failed, the matching combo box stays empty and its value does not show.
            LoadFormData(Indx)

            ' VB's And evaluates all three flags. The tab is removed only when none of them is
            ' True.
            If CCAvailable = False And BWAvailable = False And InvAvailable = False Then
                Me.TabControl1.TabPages.Remove(TabPage1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Runs three required-field checks in order. The first empty field gets an error mark and ends
    ''' the click, with no save and no move. In lookup mode, txt_LedgerName is hidden and holds
    ''' whatever cb_LedgerName's handler last copied in.
    ''' </summary>
    Private Sub btn_saveAndNext_Click(sender As Object, e As EventArgs) Handles btn_saveAndNext.Click
        Try
            ' Previous is enabled before the checks run, so it is enabled even when a check stops
            ' the click.
            Me.btn_Previous.Enabled = True
            Me.ErrorProvider1.Clear()
            If Me.txt_LedgerName.Text = "" Then
                Me.ErrorProvider1.SetError(txt_LedgerName, "Please select/enter the Ledger name.")
                Exit Sub
            End If

            If Me.txt_VchTypes.Text = "" Then
                Me.ErrorProvider1.SetError(txt_VchTypes, "Please enter Voucher type.")
                Exit Sub
            End If

            If Me.txt_VoucherNumber.Text = "" Then
                Me.ErrorProvider1.SetError(txt_VoucherNumber, "Please enter Voucher number.")
                Exit Sub
            End If

            ' Writes the current editors into row Indx. A cell whose write fails is skipped, and
            ' the rest are still saved.
            SaveDataInDataGridView(Indx)
            Try
                Dim frm As New Frm_PreviewSales
                frm.dgv_PreviewData = Me.dgv_SalesVchData
            Catch ex As Exception

            End Try

            ' The last row index is Rows.Count - 1. For example, with 10 rows a click on row 9
            ' saves it and stays on it.
            If Indx >= Me.dgv_SalesVchData.Rows.Count - 1 Then
                Exit Sub
            End If

            ' Move forward, save the new position globally so a later form instance resumes here,
            ' and show that row. Example: with 10 rows, saving row 3 moves to row 4.
            Indx = Indx + 1
            GlobalVariable1.lastViewedIndex = Indx
            LoadFormData(Indx)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies each editor into its named cell of row Ind. Each write has its own Try, so a missing
    ''' column or a failed conversion loses only that one cell. If Ind is out of range, every write
    ''' fails silently and nothing is saved.
    ''' </summary>
    Protected Sub SaveDataInDataGridView(ByVal Ind As Integer)
        Dim Details As New List(Of String)
        Try
            ' The date is stored as text using CStr's current-culture format. LoadFormData parses
            ' it back with CDate under the same culture.
            Me.dgv_SalesVchData.Rows(Ind).Cells("TrDate").Value = CStr(Me.dtp_Date.Value)
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value = Me.txt_LedgerName.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("VchType").Value = Me.txt_VchTypes.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("VchNumber").Value = Me.txt_VoucherNumber.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("Debit").Value = Me.txt_Debit.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("Credit").Value = Me.txt_Credit.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("TransType").Value = Me.txt_TransactionType.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("Narration").Value = Me.txt_Description.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("ValueDate").Value = CStr(Me.dtp_ValueDate.Value)
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("ChequeNo").Value = Me.txt_insNo.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("PartyLedgerName").Value = Me.txt_PartyLedgerName.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("Address").Value = Me.txt_Address.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("StateName").Value = Me.txt_Statename.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("Country").Value = Me.txt_Country.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("GSTIN").Value = Me.txt_GSTIN.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("PAN").Value = Me.txt_PAN.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("PlaceofSupply").Value = Me.txt_PlaceOfSupply.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("CSTNo").Value = Me.txt_CSTNo.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("VATTinNo").Value = Me.txt_VAtTinNo.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("SupplierDate").Value = Me.txt_SupDate.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("SupplierInvoice").Value = Me.txt_SupInvoice.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("IsAdvanceReceipt").Value = Me.txt_IsAdvRct.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("GSTRegisterationType").Value = Me.txt_GSTRegType.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("BuyerName").Value = Me.txt_BuyerName.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("LedgerWiseNarration").Value = Me.txt_LedgerWiseNarration.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("EnteredBy").Value = Me.txt_EnteredBy.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("ReferenceNo").Value = Me.txt_ReferenceNumber.Text
        Catch ex As Exception

        End Try
        Try
            ' In lookup mode this text box is hidden and filled by cb_CostCategory's handler. The
            ' cost centre write below works the same way with cb_CostCentres.
            Me.dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value = Me.txt_CostCategory.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value = Me.txt_CostCentres.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("CCDebit").Value = Me.txt_CCDebit.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("CCCredit").Value = Me.txt_CCCredit.Text
        Catch ex As Exception

        End Try
        Try
            ' The selected item object itself is stored, not its text. When nothing is selected,
            ' SelectedIndex is -1 and the cell gets Nothing.
            Me.dgv_SalesVchData.Rows(Ind).Cells("BillType").Value = Me.cb_BillType.SelectedItem
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("BillRefName").Value = Me.txt_RefName.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("BWDebit").Value = Me.txt_BillDebit.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("BWCredit").Value = Me.txt_BillCredit.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("CreditPeriod").Value = Me.txt_CreditPeriod.Text
        Catch ex As Exception

        End Try
        Try
            ' ToString is called on the selection. When nothing is selected it throws, the Try
            ' swallows the error, and the cell keeps its earlier value. Picking the placeholder
            ' first entry saves the placeholder text.
            Me.dgv_SalesVchData.Rows(Ind).Cells("ItemName").Value = Me.cb_ItemName.SelectedItem.ToString()
        Catch ex As Exception

        End Try
        Try
            ' Like BillType, this stores the selected object, which is Nothing when no unit is
            ' chosen.
            Me.dgv_SalesVchData.Rows(Ind).Cells("UOM").Value = Me.cb_UOM.SelectedItem
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("Rate").Value = Me.txt_Rate.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("ItemLedger").Value = Me.txt_LedgerItem.Text
        Catch ex As Exception

        End Try
        Try
            Me.dgv_SalesVchData.Rows(Ind).Cells("Godown").Value = Me.txt_godown.Text
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Blanks every editor first, then reads each cell of row Ind in its own Try. A cell that is
    ''' Nothing, missing or unparsable throws and keeps the blank or today's date, so values from
    ''' the row shown before never carry over. An out-of-range Ind leaves the whole form blank.
    ''' </summary>
    Protected Sub LoadFormData(ByVal Ind As Integer)
        Me.dtp_Date.Value = Today.Date
        Me.txt_Description.Text = ""
        Me.txt_LedgerName.Text = ""
        Me.txt_VoucherNumber.Text = ""
        Me.txt_VchTypes.Text = ""
        Me.txt_Debit.Text = ""
        Me.txt_Credit.Text = ""
        ' Both amount boxes are re-enabled on every load, whatever state the last row left them
        ' in.
        Me.txt_Debit.Enabled = True
        Me.txt_Credit.Enabled = True
        Me.txt_TransactionType.Text = ""
        Me.txt_insNo.Text = ""
        Me.dtp_ValueDate.Value = Today.Date
        Me.txt_Statename.Text = ""
        Me.txt_PartyLedgerName.Text = ""
        Me.txt_Country.Text = ""
        Me.txt_GSTIN.Text = ""
        Me.txt_PAN.Text = ""
        Me.txt_GSTRegType.Text = ""
        Me.txt_IsAdvRct.Text = ""
        Me.txt_Address.Text = ""
        Me.txt_BuyerName.Text = ""
        Me.txt_CSTNo.Text = ""
        Me.txt_VAtTinNo.Text = ""
        Me.txt_ReferenceNumber.Text = ""
        Me.txt_SupDate.Text = ""
        Me.txt_SupInvoice.Text = ""
        Me.txt_PlaceOfSupply.Text = ""
        Me.txt_LedgerWiseNarration.Text = ""
        Me.txt_EnteredBy.Text = ""
        Me.txt_CostCategory.Text = ""
        Me.txt_CostCentres.Text = ""
        ' Setting -1 raises SelectedIndexChanged. The handler sees no selection and leaves the
        ' text boxes, which were just cleared above, untouched. This reset also means that
        ' selecting the same cost name again below still raises the handler.
        Me.cb_CostCategory.SelectedIndex = -1
        Me.cb_CostCentres.SelectedIndex = -1
        Me.txt_CCDebit.Text = ""
        Me.txt_CCCredit.Text = ""
        ' The bill type, item and unit combo boxes are cleared so that an unmatched cell below
        ' leaves them empty.
        Me.cb_BillType.SelectedIndex = -1
        Me.txt_RefName.Text = ""
        Me.txt_BillDebit.Text = ""
        Me.txt_BillCredit.Text = ""
        Me.txt_CreditPeriod.Text = ""
        Me.cb_ItemName.SelectedIndex = -1
        Me.cb_UOM.SelectedIndex = -1
        Me.txt_Rate.Text = ""
        Me.txt_LedgerItem.Text = ""
        Me.txt_godown.Text = ""
        Try
            ' CDate on an empty or unparsable string throws, so the date picker keeps today's
            ' date.
            Me.dtp_Date.Value = CDate(Me.dgv_SalesVchData.Rows(Ind).Cells("TrDate").Value.ToString())
        Catch ex As Exception

        End Try
        Try
            If TallyDataConn = True Then
                ' If the row's ledger is not in the list, the SelectedIndexChanged handler does
                ' not copy a name in. txt_LedgerName then stays blank from the reset above, and
                ' Save & Next stops at the ledger check. Clearing the selection first makes the
                ' handler run even when this row has the same ledger as the one before.
                Me.cb_LedgerName.SelectedIndex = -1
                Me.cb_LedgerName.SelectedItem = Me.dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString()
            Else
                ' Without the lookup lists, the stored ledger name goes straight into the visible
                ' text box.
                Me.txt_LedgerName.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString()
            End If
        Catch ex As Exception

        End Try
        Try
            ' The voucher type and voucher number read here are two of the three fields Save &
            ' Next requires. If either cell is empty, the next save stops with an error mark.
            Me.txt_VchTypes.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("VchType").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_VoucherNumber.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("VchNumber").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_Debit.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("Debit").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_Credit.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("Credit").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_TransactionType.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("TransType").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_Description.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("Narration").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            ' Follows the same rule as the transaction date: a value that will not parse leaves
            ' today's date.
            Me.dtp_ValueDate.Value = CDate(Me.dgv_SalesVchData.Rows(Ind).Cells("ValueDate").Value.ToString())
        Catch ex As Exception

        End Try
        Try
            Me.txt_insNo.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("ChequeNo").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_PartyLedgerName.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("PartyLedgerName").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_Address.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("Address").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_Statename.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("StateName").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_Country.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("Country").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_GSTIN.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("GSTIN").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_PAN.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("PAN").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_PlaceOfSupply.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("PlaceofSupply").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_CSTNo.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("CSTNo").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_VAtTinNo.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("VATTinNo").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_SupDate.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("SupplierDate").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_SupInvoice.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("SupplierInvoice").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_IsAdvRct.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("IsAdvanceReceipt").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_GSTRegType.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("GSTRegisterationType").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_BuyerName.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("BuyerName").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_LedgerWiseNarration.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("LedgerWiseNarration").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_ReferenceNumber.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("ReferenceNo").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_EnteredBy.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("EnteredBy").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            If TallyDataConn = True Then
                ' Selecting a matching name raises cb_CostCategory's handler, which copies the
                ' name into txt_CostCategory so it can be saved.
                Me.cb_CostCategory.SelectedItem = Me.dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value.ToString()
            Else
                ' In free-text mode the cost category is typed directly into the text box, which
                ' is what SaveDataInDataGridView reads back.
                Me.txt_CostCategory.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value.ToString()
            End If
        Catch ex As Exception

        End Try
        Try
            If TallyDataConn = True Then
                ' The same selection-and-copy path as cost category, through cb_CostCentres and
                ' txt_CostCentres.
                Me.cb_CostCentres.SelectedItem = Me.dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value.ToString()
            Else
                Me.txt_CostCentres.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value.ToString()
            End If
        Catch ex As Exception

        End Try
        Try
            Me.txt_CCDebit.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("CCDebit").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_CCCredit.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("CCCredit").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            ' Selecting by value matches against the combo box's existing items. The text stored
            ' by the save path (the selected object's text) matches the same item.
            Me.cb_BillType.SelectedItem = Me.dgv_SalesVchData.Rows(Ind).Cells("BillType").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_RefName.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("BillRefName").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_BillDebit.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("BWDebit").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_BillCredit.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("BWCredit").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_CreditPeriod.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("CreditPeriod").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            ' Items are the names loaded from the StockItem query, so a stored item name selects
            ' its entry only when that name is in the list.
            Me.cb_ItemName.SelectedItem = Me.dgv_SalesVchData.Rows(Ind).Cells("ItemName").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            ' The same as the item name, matched against the names loaded from the Unit query.
            Me.cb_UOM.SelectedItem = Me.dgv_SalesVchData.Rows(Ind).Cells("UOM").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_Rate.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("Rate").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_LedgerItem.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("ItemLedger").Value.ToString()
        Catch ex As Exception

        End Try
        Try
            Me.txt_godown.Text = Me.dgv_SalesVchData.Rows(Ind).Cells("Godown").Value.ToString()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Appends a placeholder entry at index 0, then every ledger name from the ODBC source. Nothing
    ''' is cleared first, so a second call would add a second placeholder and duplicate names. Open
    ''' and read errors are not caught here and go to the caller's Try in Load.
    ''' </summary>
    Protected Sub LoadLedgers()
        Me.cb_LedgerName.Items.Add("----------Select Ledger Name----------")
        Dim odbconn As OdbcConnection = Nothing
        Dim listOfLedgers As New List(Of String)
        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data sources are
        ' registered separately for each bitness, so the DSN name must match the running process.
        If IntPtr.Size = 4 Then
            odbconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            odbconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        ' The query sorts names on the source side, and the order read back is the order added
        ' below.
        Dim sql As String = "Select $Name from Ledger order by $Name"
        Dim cmd As New OdbcCommand(sql)
        'Sql Command Open Connection
        odbconn.Open()
        cmd.Connection = odbconn

        ' Each row's first column is read as text. A DBNull value becomes an empty string and is
        ' added like any other name.
        Dim reader As OdbcDataReader = cmd.ExecuteReader
        While reader.Read
            listOfLedgers.Add(reader.Item(0).ToString)
        End While
        reader.Close()
        odbconn.Close()

        Dim GodownNames As New List(Of String)
        ' Distinct keeps one copy of each name. For example, "Cash", "Cash", "Sales" becomes
        ' "Cash", "Sales".
        GodownNames.AddRange(listOfLedgers.Distinct())

        For i As Integer = 0 To GodownNames.Count - 1
            Me.cb_LedgerName.Items.Add(GodownNames(i).ToString())
        Next
    End Sub

    ''' <summary>
    ''' Follows the same steps as LoadLedgers, using cost category names. The placeholder at index 0
    ''' has no special handling in cb_CostCategory's handler.
    ''' </summary>
    Protected Sub LoadCostCategory()
        Me.cb_CostCategory.Items.Add("----------Select Cost Category----------")
        Dim odbconn As OdbcConnection = Nothing
        Dim listOfGodown As New List(Of String)
        If IntPtr.Size = 4 Then
            odbconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            odbconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim sql As String = "Select $Name from CostCategory order by $Name"
        Dim cmd As New OdbcCommand(sql)
        'Sql Command Open Connection
        odbconn.Open()
        cmd.Connection = odbconn

        Dim reader As OdbcDataReader = cmd.ExecuteReader
        While reader.Read
            listOfGodown.Add(reader.Item(0).ToString)
        End While
        reader.Close()
        odbconn.Close()

        Dim GodownNames As New List(Of String)
        GodownNames.AddRange(listOfGodown.Distinct())

        For i As Integer = 0 To GodownNames.Count - 1
            Me.cb_CostCategory.Items.Add(GodownNames(i).ToString())
        Next
    End Sub

    ''' <summary>
    ''' Follows the same steps as LoadLedgers, using names from the CostCentreBreakUp query for
    ''' cb_CostCentres.
    ''' </summary>
    Protected Sub LoadCostCentres()
        Me.cb_CostCentres.Items.Add("----------Select Cost Centre----------")
        Dim odbconn As OdbcConnection = Nothing
        Dim listOfGodown As New List(Of String)
        If IntPtr.Size = 4 Then
            odbconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            odbconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim sql As String = "Select $Name from CostCentreBreakUp order by $Name"
        Dim cmd As New OdbcCommand(sql)
        'Sql Command Open Connection
        odbconn.Open()
        cmd.Connection = odbconn

        Dim reader As OdbcDataReader = cmd.ExecuteReader

        While reader.Read
            listOfGodown.Add(reader.Item(0).ToString)
        End While
        reader.Close()
        odbconn.Close()

        Dim GodownNames As New List(Of String)
        GodownNames.AddRange(listOfGodown.Distinct())

        For i As Integer = 0 To GodownNames.Count - 1
            Me.cb_CostCentres.Items.Add(GodownNames(i).ToString())
        Next
    End Sub

    ''' <summary>
    ''' Fills cb_ItemName with a placeholder followed by distinct stock item names, using the same
    ''' connection choice and read loop as the other loaders.
    ''' </summary>
    Protected Sub Loaditems()
        Me.cb_ItemName.Items.Add("----------Select Item Name----------")
        Dim odbconn As OdbcConnection = Nothing
        Dim listOfItems As New List(Of String)
        If IntPtr.Size = 4 Then
            odbconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            odbconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim sql As String = "Select $Name from StockItem order by $Name"
        Dim cmd As New OdbcCommand(sql)
        'Sql Command Open Connection
        odbconn.Open()
        cmd.Connection = odbconn

        Dim reader As OdbcDataReader = cmd.ExecuteReader
        While reader.Read
            listOfItems.Add(reader.Item(0).ToString)
        End While
        reader.Close()
        odbconn.Close()

        Dim ItemNames As New List(Of String)
        ItemNames.AddRange(listOfItems.Distinct())

        For i As Integer = 0 To ItemNames.Count - 1
            Me.cb_ItemName.Items.Add(ItemNames(i).ToString())
        Next
    End Sub

    ''' <summary>
    ''' Fills cb_UOM with a placeholder followed by distinct unit names from the Unit query.
    ''' </summary>
    Protected Sub LoadUOM()
        Me.cb_UOM.Items.Add("----------Select UOM----------")
        Dim odbconn As OdbcConnection = Nothing
        Dim listOfItems As New List(Of String)
        If IntPtr.Size = 4 Then
            odbconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            odbconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        Dim sql As String = "Select $Name from Unit order by $Name"
        Dim cmd As New OdbcCommand(sql)
        'Sql Command Open Connection
        odbconn.Open()
        cmd.Connection = odbconn

        Dim reader As OdbcDataReader = cmd.ExecuteReader
        While reader.Read
            listOfItems.Add(reader.Item(0).ToString)
        End While
        reader.Close()
        odbconn.Close()

        Dim ItemNames As New List(Of String)
        ItemNames.AddRange(listOfItems.Distinct())

        For i As Integer = 0 To ItemNames.Count - 1
            Me.cb_UOM.Items.Add(ItemNames(i).ToString())
        Next
    End Sub

    ''' <summary>
    ''' Closes without saving the editors. Rows written earlier by Save &amp; Next stay in the grid.
    ''' </summary>
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves back one row without saving the editors, so unsaved changes on the current row are
    ''' lost. The button disables itself on reaching row 0, which keeps Indx from going negative
    ''' through this path.
    ''' </summary>
    Private Sub btn_Previous_Click(sender As Object, e As EventArgs) Handles btn_Previous.Click
        Try
            Indx = Indx - 1
            LoadFormData(Indx)
            ' Example: from row 1, the click shows row 0 and disables the button. Save & Next
            ' enables it again.
            If Indx = 0 Then
                Me.btn_Previous.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cb_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LedgerName.SelectedIndexChanged
        Me.ErrorProvider1.Clear()
        Try
            ' With late binding, a Nothing selection compares equal to "", so clearing the
            ' selection leaves the text box as it was. Picking the placeholder first entry clears
            ' the text box, so the ledger check in Save & Next still applies.
            If Me.cb_LedgerName.SelectedItem = "" Then

            ElseIf Me.cb_LedgerName.SelectedItem = "----------Select Ledger Name----------" Then
                Me.txt_LedgerName.Text = ""
            Else
                ' This is the only path in lookup mode that sets txt_LedgerName, which the ledger
                ' check and the Led_Name save both read.
                Me.txt_LedgerName.Text = Me.cb_LedgerName.SelectedItem.ToString()
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cb_VoucherType_SelectedIndexChanged(sender As Object, e As EventArgs)
        Me.ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' ErrorProvider.Clear removes every error mark on the form, not just the one on this box. The
    ''' two handlers below do the same.
    ''' </summary>
    Private Sub txt_Credit_TextChanged(sender As Object, e As EventArgs) Handles txt_Credit.TextChanged
        Me.ErrorProvider1.Clear()
    End Sub

    Private Sub txt_Debit_TextChanged(sender As Object, e As EventArgs) Handles txt_Debit.TextChanged
        Me.ErrorProvider1.Clear()
    End Sub

    Private Sub txt_VoucherNumber_TextChanged(sender As Object, e As EventArgs) Handles txt_VoucherNumber.TextChanged
        Me.ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' Copies the chosen registration type into the text box that gets saved. With no selection,
    ''' ToString throws, the Try swallows it, and the text box keeps its value.
    ''' </summary>
    Private Sub cb_GStRegtype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_GStRegtype.SelectedIndexChanged
        Try
            Me.txt_GSTRegType.Text = Me.cb_GStRegtype.SelectedItem.ToString()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unlike the ledger handler, this one does not single out the placeholder entry, so choosing
    ''' the placeholder copies its text into txt_CostCategory, which is then saved.
    ''' </summary>
    Private Sub cb_CostCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CostCategory.SelectedIndexChanged
        Me.ErrorProvider1.Clear()
        Try
            If Me.cb_CostCategory.SelectedItem = "" Then

            Else
                Me.txt_CostCategory.Text = Me.cb_CostCategory.SelectedItem.ToString()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the cost category handler for cost centres. An empty selection leaves
    ''' txt_CostCentres alone, and any other entry, including the placeholder, is copied in.
    ''' </summary>
    Private Sub cb_CostCentres_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CostCentres.SelectedIndexChanged
        Me.ErrorProvider1.Clear()
        Try
            If Me.cb_CostCentres.SelectedItem = "" Then

            Else
                Me.txt_CostCentres.Text = Me.cb_CostCentres.SelectedItem.ToString()
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
