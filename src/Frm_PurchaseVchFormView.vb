' Shows one row of the voucher grid dgv_SalesVchData at a time as a form of fields, lets the user
' edit it and writes it back into the grid. Indx holds the row on show. LoadFormData copies that
' row's cells into the controls, SaveDataInDataGridView copies the controls back into the same
' cells by column name, and the Save and Next and Previous buttons move Indx between those two
' calls. When TallyDataConn is True, the ledger, cost category and cost centre are picked from
' combo boxes filled by ODBC queries to Tally, and the combo handlers copy each choice into the
' hidden text boxes that Save reads; otherwise those text boxes are typed into directly. The item
' and UOM combos are filled the same way but are read directly by Save.
Imports System.Data.Odbc
Public Class Frm_PurchaseVchFormView
    ''' <summary>
    ''' Indx is the grid row being shown. It takes the value of lastViewedIndex when the form object
    ''' is created, so the form reopens on the last row reached.
    ''' </summary>
    Public Indx As Integer = lastViewedIndex
    ''' <summary>
    ''' Save and Next steps over a row whose Led_Name cell equals this value, so that row is never
    ''' loaded by moving forward.
    ''' </summary>
    Public BankName As String = Nothing
    ''' <summary>
    ''' Load and LoadFormData both read this flag, so it must be set before the form is shown. True
    ''' means the combo boxes filled from Tally are used; False means plain text boxes are used.
    ''' </summary>
    Public TallyDataConn As Boolean = False
    ''' <summary>
    ''' These three flags are read only in Load: when CCAvailable, BWAvailable and InvAvailable are
    ''' all False, TabPage1 is removed from the form.
    ''' </summary>
    Public CCAvailable As Boolean = False
    Public InvAvailable As Boolean = False
    Public BWAvailable As Boolean = False
    Private Sub Frm_PurchaseVchFormView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Previous starts disabled only when the form opens on row 0, because there is no
            ' earlier row to go to.
            If Indx <> 0 Then
                btn_Previous.Enabled = True
            Else
                btn_Previous.Enabled = False
            End If
            ' In connected mode the combos are shown and the matching text boxes are hidden. The
            ' hidden text boxes still carry the values, since the combo handlers write into them
            ' and SaveDataInDataGridView reads them.
            If TallyDataConn Then
                cb_LedgerName.Visible = True
                txt_LedgerName.Visible = False
                cb_CostCategory.Visible = True
                txt_CostCategory.Visible = False
                cb_CostCentres.Visible = True
                txt_CostCentres.Visible = False
                ' Each loader opens its own ODBC connection. If any of them throws, the remaining
                ' loaders are skipped and a message is shown, but LoadFormData, the tab removal and
                ' TopMost still run.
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
                ' In offline mode the combos stay hidden and are never filled, so the user types
                ' the ledger, cost category and cost centre directly.
                txt_LedgerName.Visible = True
                cb_LedgerName.Visible = False
                cb_CostCategory.Visible = False
                txt_CostCategory.Visible = True
                cb_CostCentres.Visible = False
                txt_CostCentres.Visible = True
            End If

            ' This runs after the loaders so that the combos already hold the Tally names that
            ' LoadFormData selects by value. If a loader failed, the selections it would have made
            ' simply find nothing to match.
            LoadFormData(Indx)
            ' With all three flags False, removing TabPage1 hides its fields. Its controls still
            ' exist, so Save keeps writing their (empty) values.
            If CCAvailable = False And BWAvailable = False And InvAvailable = False Then
                TabControl1.TabPages.Remove(TabPage1)
            End If
            ' Keeps this form above the caller's windows while it is open.
            Me.TopMost = True
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btn_saveAndNext_Click(sender As Object, e As EventArgs) Handles btn_saveAndNext.Click
        Try
            ' Previous is enabled before validation, so it stays enabled even when a check below
            ' stops the save.
            btn_Previous.Enabled = True
            ' Clearing first means only the failure from this click is marked.
            ErrorProvider1.Clear()
            ' The checks run in order and stop at the first empty field; in that case nothing is
            ' written to the grid and Indx is unchanged. In connected mode txt_LedgerName is
            ' filled by cb_LedgerName_SelectedIndexChanged, so this check in effect requires a
            ' real ledger selection.
            If txt_LedgerName.Text = "" Then
                ErrorProvider1.SetError(txt_LedgerName, "Please select/enter the Ledger name.")
                Return
            End If
            If txt_VchTypes.Text = "" Then
                ErrorProvider1.SetError(txt_VchTypes, "Please enter Voucher type.")
                Return
            End If
            If txt_VoucherNumber.Text = "" Then
                ErrorProvider1.SetError(txt_VoucherNumber, "Please enter Voucher number.")
                Return
            End If
            ' The current form is written into row Indx before Indx moves, so the row being left
            ' keeps the edits.
            SaveDataInDataGridView(Indx)

            Try
                Dim Con As New Frm_PreviewPurchase
                Con.dgv_PreviewData = dgv_SalesVchData
            Catch ex As Exception

            End Try

            ' The Rows.Count - 1 boundary means that with 5 rows, once Indx reaches 4 the click
            ' saves that row and stays on it.
            If Indx >= dgv_SalesVchData.Rows.Count - 1 Then
                Return
            End If

            ' lastViewedIndex follows each forward move so that a new form instance opens on this
            ' row.
            Indx = Indx + 1
            lastViewedIndex = Indx

            ' Only one BankName row is skipped. For example, with rows 0 to 4 and the bank line at
            ' row 2, saving row 1 makes Indx 2, which matches, so Indx becomes 3 and row 3 is
            ' loaded. If row 3 also matched, it would still be shown.
            If dgv_SalesVchData.Rows(Indx).Cells("Led_Name").Value = BankName Then
                ' When the bank line is the last row, the row just saved stays shown.
                If Indx = dgv_SalesVchData.Rows.Count - 1 Then
                    Indx = Indx - 1
                Else
                    Indx = Indx + 1
                End If
                lastViewedIndex = Indx
            End If

            ' LoadFormData clears every field and then fills it from the new row, so nothing from
            ' the saved row carries over.
            LoadFormData(Indx)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies each control into the named cell of row Ind. Each assignment has its own Try, so a
    ''' missing column, an out-of-range Ind or a null selection skips only that one field and the
    ''' rest are still written. Values are stored as text, or as the raw combo selection, and no
    ''' type checking is done.
    ''' </summary>
    Protected Sub SaveDataInDataGridView(Ind As Integer)
        Dim LedgerListForMasterCreation As New List(Of String)
        Try
            ' The date is stored as text in the current culture's format. LoadFormData reads it
            ' back with CDate, so the round trip depends on the same culture.
            dgv_SalesVchData.Rows(Ind).Cells("TrDate").Value = CStr(dtp_Date.Value)
        Catch ex As Exception

        End Try
        Try
            ' The ledger comes from the text box in both modes, because in connected mode the
            ' combo handler fills it.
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
            dgv_SalesVchData.Rows(Ind).Cells("GSTRegisterationType").Value = txt_GSTRegType.Text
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
            ' The cost category and cost centre are also read from the text boxes. In connected
            ' mode the combo handlers keep those text boxes in step with the selection.
            dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value = txt_CostCategory.Text
        Catch ex As Exception

        End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value = txt_CostCentres.Text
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
            ' SelectedItem is stored as is, so with no selection the cell is set to Nothing.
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
            ' ItemName calls ToString on the selection. With nothing selected this throws, the
            ' Catch skips the assignment, and the cell keeps its previous value. UOM below stores
            ' the selection directly and writes Nothing instead.
            dgv_SalesVchData.Rows(Ind).Cells("ItemName").Value = cb_ItemName.SelectedItem.ToString
        Catch ex As Exception

        End Try
        Try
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
    ''' The reset below lets a null cell leave its field empty, because Value.ToString throws and
    ''' the Catch skips the assignment.
    ''' </summary>
    Protected Sub LoadFormData(Ind As Integer)
        ' The reset phase: every field is cleared and every combo is deselected before any cell is
        ' read, so a field whose cell fails to load stays empty rather than showing the previous
        ' row.
        dtp_Date.Value = Today.Date
        txt_Description.Text = ""
        txt_LedgerName.Text = ""
        txt_VoucherNumber.Text = ""
        txt_VchTypes.Text = ""
        txt_Debit.Text = ""
        txt_Credit.Text = ""
        ' Debit and Credit are re-enabled for every row loaded.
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
        ' Setting SelectedIndex to -1 fires the cost combo handlers. Their Nothing selection
        ' compares equal to "", so they leave the cleared text boxes alone.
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
            ' An empty or unparseable date makes CDate throw, so the picker keeps today's date
            ' from the reset.
            dtp_Date.Value = CDate(dgv_SalesVchData.Rows(Ind).Cells("TrDate").Value.ToString)
        Catch ex As Exception

        End Try
        Try
            If TallyDataConn Then
                ' In connected mode txt_LedgerName was cleared above, and it is refilled only
                ' through cb_LedgerName_SelectedIndexChanged. Clearing the selection first makes
                ' that handler run even when this row has the same ledger as the one before.
                cb_LedgerName.SelectedIndex = -1
                ' If the stored ledger is not among the Tally names, the selection stays at -1.
                ' txt_LedgerName then stays empty, and Save will ask for a ledger.
                cb_LedgerName.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString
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
            ' ValueDate follows the same rule as TrDate: if the text cannot be parsed, the picker
            ' keeps today's date.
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
            txt_GSTRegType.Text = dgv_SalesVchData.Rows(Ind).Cells("GSTRegisterationType").Value.ToString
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
                ' In connected mode only the combo is set. A name not in its list leaves the
                ' selection at -1, so txt_CostCategory stays empty from the reset.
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
            ' The bill type, item and UOM combos are selected by matching text. A value not in a
            ' combo's list leaves that combo unselected.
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
    ''' Fills cb_LedgerName from Tally over ODBC. The DSN is chosen by pointer size, so a 32-bit
    ''' process uses the 32-bit DSN and a 64-bit process uses the 64-bit one. Errors such as a
    ''' missing driver or an unreachable Tally are not caught here; they propagate to the Try in
    ''' Load.
    ''' </summary>
    Protected Sub LoadLedgers()
        ' Choosing the placeholder clears txt_LedgerName in the SelectedIndexChanged handler, so
        ' the empty-ledger check in Save still applies.
        cb_LedgerName.Items.Add("----------Select Ledger Name----------")
        ' If IntPtr.Size were neither 4 nor 8, this would stay Nothing and Open would throw.
        Dim TallyConnection As OdbcConnection = Nothing
        Dim LedgerList As New List(Of String)

        'Tally Connection
        If IntPtr.Size = 4 Then
            'Bit 32 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then
            'Bit 64 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If
        ' The query returns one ledger name per row, sorted by name. Only column 0 is read below.
        Dim str2 As String = "Select $Name from Ledger order by $Name"
        Dim cmd2 = New OdbcCommand(str2)
        TallyConnection.Open()
        cmd2.Connection = TallyConnection
        Dim reader2 As OdbcDataReader = cmd2.ExecuteReader()

        While reader2.Read
            LedgerList.Add(reader2.Item(0).ToString)
        End While
        reader2.Close()
        TallyConnection.Close()

        'Remove Duplication
        Dim newLedgerList As New List(Of String)
        ' Distinct collapses repeated names, so two ledgers both returned as the same name become
        ' one combo entry. Names are appended after the placeholder, which stays at index 0.
        newLedgerList.AddRange(LedgerList.Distinct.ToList())
        For i = 0 To newLedgerList.Count - 1
            cb_LedgerName.Items.Add(newLedgerList(i).ToString)
        Next

    End Sub

    ''' <summary>
    ''' Fills cb_CostCategory the same way LoadLedgers fills the ledger combo, querying CostCategory
    ''' instead.
    ''' </summary>
    Protected Sub LoadCostCategory()
        ' The cost category handler copies any non-empty selection, so choosing this placeholder
        ' puts its text into txt_CostCategory.
        cb_CostCategory.Items.Add("----------Select Cost Category----------")
        Dim TallyConnection As OdbcConnection = Nothing
        Dim CostCatList As New List(Of String)

        'Tally Connection
        If IntPtr.Size = 4 Then
            'Bit 32 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then
            'Bit 64 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If
        Dim str2 As String = "Select $Name from CostCategory order by $Name"
        Dim cmd2 = New OdbcCommand(str2)
        TallyConnection.Open()
        cmd2.Connection = TallyConnection
        Dim reader2 As OdbcDataReader = cmd2.ExecuteReader()

        While reader2.Read
            CostCatList.Add(reader2.Item(0).ToString)
        End While
        reader2.Close()
        TallyConnection.Close()

        'Remove Duplication
        Dim newLedgerList As New List(Of String)
        newLedgerList.AddRange(CostCatList.Distinct.ToList())
        For i = 0 To newLedgerList.Count - 1
            cb_CostCategory.Items.Add(newLedgerList(i).ToString)
        Next

    End Sub

    ''' <summary>
    ''' Fills cb_CostCentres the same way as LoadLedgers, querying CostCentreBreakUp.
    ''' </summary>
    Protected Sub LoadCostCentres()
        cb_CostCentres.Items.Add("----------Select Cost Centre----------")
        Dim TallyConnection As OdbcConnection = Nothing
        Dim CostCentresList As New List(Of String)

        'Tally Connection
        If IntPtr.Size = 4 Then
            'Bit 32 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then
            'Bit 64 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If
        Dim str2 As String = "Select $Name from CostCentreBreakUp order by $Name"
        Dim cmd2 = New OdbcCommand(str2)
        TallyConnection.Open()
        cmd2.Connection = TallyConnection
        Dim reader2 As OdbcDataReader = cmd2.ExecuteReader()

        While reader2.Read
            CostCentresList.Add(reader2.Item(0).ToString)
        End While
        reader2.Close()
        TallyConnection.Close()

        'Remove Duplication
        Dim newLedgerList As New List(Of String)
        newLedgerList.AddRange(CostCentresList.Distinct.ToList())
        For i = 0 To newLedgerList.Count - 1
            cb_CostCentres.Items.Add(newLedgerList(i).ToString)
        Next

    End Sub

    ''' <summary>
    ''' Fills cb_ItemName the same way as LoadLedgers, querying StockItem. SaveDataInDataGridView
    ''' reads this combo directly, so a selected placeholder is written as the item name.
    ''' </summary>
    Protected Sub Loaditems()
        cb_ItemName.Items.Add("----------Select Item Name----------")
        Dim TallyConnection As OdbcConnection = Nothing
        Dim StockList As New List(Of String)

        'Tally Connection
        If IntPtr.Size = 4 Then
            'Bit 32 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then
            'Bit 64 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If
        Dim str2 As String = "Select $Name from StockItem order by $Name"
        Dim cmd2 = New OdbcCommand(str2)
        TallyConnection.Open()
        cmd2.Connection = TallyConnection
        Dim reader2 As OdbcDataReader = cmd2.ExecuteReader()

        While reader2.Read
            StockList.Add(reader2.Item(0).ToString)
        End While
        reader2.Close()
        TallyConnection.Close()

        'Remove Duplication
        Dim newLedgerList As New List(Of String)
        newLedgerList.AddRange(StockList.Distinct.ToList())
        For i = 0 To newLedgerList.Count - 1
            cb_ItemName.Items.Add(newLedgerList(i).ToString)
        Next

    End Sub
    ''' <summary>
    ''' Fills cb_UOM the same way as LoadLedgers, querying Unit.
    ''' </summary>
    Protected Sub LoadUOM()
        cb_UOM.Items.Add("----------Select UOM----------")
        Dim TallyConnection As OdbcConnection = Nothing
        Dim UOMList As New List(Of String)

        'Tally Connection
        If IntPtr.Size = 4 Then
            'Bit 32 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        ElseIf IntPtr.Size = 8 Then
            'Bit 64 Process
            TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

        End If
        Dim str2 As String = "Select $Name from Unit order by $Name"
        Dim cmd2 = New OdbcCommand(str2)
        TallyConnection.Open()
        cmd2.Connection = TallyConnection
        Dim reader2 As OdbcDataReader = cmd2.ExecuteReader()

        While reader2.Read
            UOMList.Add(reader2.Item(0).ToString)
        End While
        reader2.Close()
        TallyConnection.Close()

        'Remove Duplication
        Dim newLedgerList As New List(Of String)
        newLedgerList.AddRange(UOMList.Distinct.ToList())
        For i = 0 To newLedgerList.Count - 1
            cb_UOM.Items.Add(newLedgerList(i).ToString)
        Next

    End Sub
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        ' Closing does not call SaveDataInDataGridView, so edits on the current row since the last
        ' Save and Next do not reach the grid.
        Me.Close()
    End Sub

    Private Sub btn_Previous_Click(sender As Object, e As EventArgs) Handles btn_Previous.Click
        Try
            ' Moving back does not save the current form first and does not step over the BankName
            ' row. Unlike Save and Next, it leaves lastViewedIndex as it was.
            Indx = Indx - 1
            LoadFormData(Indx)
            ' Previous is disabled once row 0 is shown, so Indx cannot go below 0 through this
            ' button.
            If Indx = 0 Then
                btn_Previous.Enabled = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the hidden txt_LedgerName, which Save validates and stores, in step with the ledger
    ''' combo.
    ''' </summary>
    Private Sub cb_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LedgerName.SelectedIndexChanged
        ErrorProvider1.Clear()
        Try
            ' Choosing the placeholder empties the text box, so Save's ledger check fails until a
            ' real ledger is chosen.
            If cb_LedgerName.SelectedItem = "----------Select Ledger Name----------" Then
                txt_LedgerName.Text = ""
            ElseIf cb_LedgerName.SelectedItem <> "" Then
                txt_LedgerName.Text = cb_LedgerName.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cb_VoucherType_SelectedIndexChanged(sender As Object, e As EventArgs)
        ErrorProvider1.Clear()
    End Sub

    ''' <summary>
    ''' Typing in Debit, Credit or Voucher Number clears every error mark, not only the one on that
    ''' field.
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

    ''' <summary>
    ''' Copies the chosen GST registration type into txt_GSTRegType, which is the field Save writes.
    ''' When there is no selection, ToString throws and the text box keeps its value.
    ''' </summary>
    Private Sub cb_GStRegtype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_GStRegtype.SelectedIndexChanged
        Try
            txt_GSTRegType.Text = cb_GStRegtype.SelectedItem.ToString
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies any non-empty selection into txt_CostCategory. Unlike the ledger handler, it does not
    ''' treat the placeholder specially.
    ''' </summary>
    Private Sub cb_CostCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CostCategory.SelectedIndexChanged
        ErrorProvider1.Clear()
        Try
            If cb_CostCategory.SelectedItem <> "" Then
                txt_CostCategory.Text = cb_CostCategory.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies any non-empty selection into txt_CostCentres, which Save writes to the CostCentre
    ''' cell. As with cost category, the placeholder text is copied like any other item.
    ''' </summary>
    Private Sub cb_CostCentres_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_CostCentres.SelectedIndexChanged
        ErrorProvider1.Clear()
        Try
            If cb_CostCentres.SelectedItem <> "" Then
                txt_CostCentres.Text = cb_CostCentres.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
