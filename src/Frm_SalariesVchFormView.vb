' Edits the rows of the grid dgv_SalesVchData one at a time through text boxes, two date pickers
' and combo boxes. Indx marks the current row. LoadFormData clears the fields and fills them from
' that row, and SaveDataInDataGridView writes them back to it before Save and Next moves Indx
' forward; Previous moves back without writing anything. When TallyDataConn is set, ledger names
' come from a local Tally ODBC source into a combo box, and the choice is copied into the hidden
' ledger text box, so validation and saving read that text box in both modes. Each cell is read
' and written in its own Try, so one bad or missing cell affects only its own field.
Imports System.Data.Odbc

Public Class Frm_SalariesVchFormView
    ''' <summary>
    ''' Index of the grid row shown. Save and Next writes each new value back to lastViewedIndex;
    ''' Previous does not.
    ''' </summary>
    Public Indx As Integer = lastViewedIndex
    Public BankName As String = Nothing
    ''' <summary>
    ''' Read in Load to choose between the combo box and the text box, and in LoadFormData for every
    ''' row. It must be set before the form is shown for the combo box mode to apply.
    ''' </summary>
    Public TallyDataConn As Boolean = False
    ''' <summary>
    ''' Read only in Load: when False, the bill-wise tab page is removed before the form appears.
    ''' Setting it afterwards has no effect.
    ''' </summary>
    Public BWAvailable As Boolean = False

    ''' <summary>
    ''' Previous is enabled only when the starting row is not row 0. Any exception outside the inner
    ''' ledger Try ends this handler silently, and the steps after it are skipped.
    ''' </summary>
    Private Sub Frm_SalariesVchFormView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            If Not Indx = 0 Then
                btn_Previous.Enabled = True
            Else
                btn_Previous.Enabled = False
            End If
            If TallyDataConn = True Then
                cb_LedgerName.Visible = True
                txt_LedgerName.Visible = False
                ' An exception while reading ledgers is shown to the user, and the row and the
                ' bill-wise tab are still handled below.
                Try
                    LoadLedgers()
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Else
                txt_LedgerName.Visible = True
                cb_LedgerName.Visible = False
            End If
            ' Runs after LoadLedgers, so the combo box already holds the names when the row's
            ' ledger is selected in it.
            LoadFormData(Indx)

            If BWAvailable = False Then
                TabControl1.TabPages.Remove(TabPage1)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Validation stops at the first empty field among ledger, voucher type and voucher number, and
    ''' marks only that control. The row is not saved and Indx does not move.
    ''' </summary>
    Private Sub btn_saveAndNext_Click(sender As Object, e As EventArgs) Handles btn_saveAndNext.Click
        Try
            btn_Previous.Enabled = True
            ErrorProvider1.Clear()
            ' In Tally mode this hidden box holds either the combo choice or the row's grid value,
            ' so this check applies in both modes.
            If txt_LedgerName.Text = "" Then
                ErrorProvider1.SetError(txt_LedgerName, "Please select/enter the Ledger name.")
                Exit Sub
            End If
            If txt_VchTypes.Text = "" Then
                ErrorProvider1.SetError(txt_VchTypes, "Please enter Voucher type.")
                Exit Sub
            End If
            If txt_VoucherNumber.Text = "" Then
                ErrorProvider1.SetError(txt_VoucherNumber, "Please enter Voucher number.")
                Exit Sub
            End If
            ' Writes the fields to row Indx before moving on, so edits made on this row are kept
            ' in the grid.
            SaveDataInDataGridView(Indx)
            Try
                Dim obj As New Frm_PreviewSalary()
                obj.dgv_PreviewData = dgv_SalesVchData
            Catch ex As Exception

            End Try

            Indx = Indx + 1
            lastViewedIndex = Indx
            LoadFormData(Indx)
            ' With 5 grid rows, Count - 1 is 4. Reaching index 4 disables the button, so index 4
            ' is the last row this button can move to.
            If Indx >= dgv_SalesVchData.Rows.Count - 1 Then btn_saveAndNext.Enabled = False
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each cell is written in its own Try, so a missing column name or an out-of-range Ind skips
    ''' only that cell and the rest are still written. Values are stored as the controls' text.
    ''' Dates are stored as strings through CType, whose format follows the current culture.
    ''' </summary>
    Protected Sub SaveDataInDataGridView(ByVal Ind As Integer)
        Dim listTotal As New List(Of String)
        Try
            dgv_SalesVchData.Rows(Ind).Cells("TrDate").Value = CType(dtp_Date.Value, String)
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value = txt_LedgerName.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("VchType").Value = txt_VchTypes.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("VchNumber").Value = txt_VoucherNumber.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Debit").Value = txt_Debit.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Credit").Value = txt_Credit.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("TransType").Value = txt_TransactionType.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Narration").Value = txt_Description.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("ValueDate").Value = CType(dtp_ValueDate.Value, String)
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("ChequeNo").Value = txt_insNo.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("PartyLedgerName").Value = txt_PartyLedgerName.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Address").Value = txt_Address.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("StateName").Value = txt_Statename.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("Country").Value = txt_Country.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("GSTIN").Value = txt_GSTIN.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("PAN").Value = txt_PAN.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("PlaceofSupply").Value = txt_PlaceOfSupply.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CSTNo").Value = txt_CSTNo.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("VATTinNo").Value = txt_VAtTinNo.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("SupplierDate").Value = txt_SupDate.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("SupplierInvoice").Value = txt_SupInvoice.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("IsAdvanceReceipt").Value = txt_IsAdvRct.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("GSTRegisterationType").Value = txt_GSTRegType.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("BuyerName").Value = txt_BuyerName.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("LedgerWiseNarration").Value = txt_LedgerWiseNarration.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("EnteredBy").Value = txt_EnteredBy.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("ReferenceNo").Value = txt_ReferenceNumber.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value = txt_CostCategory.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value = txt_CostCentre.Text
        Catch : End Try
        Try
            ' SelectedItem is Nothing when no bill type is chosen, so the cell then gets Nothing
            ' rather than an empty string.
            dgv_SalesVchData.Rows(Ind).Cells("BillType").Value = cb_BillType.SelectedItem()
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("BillRefName").Value = txt_RefName.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("BWDebit").Value = txt_BillDebit.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("BWCredit").Value = txt_BillCredit.Text
        Catch : End Try
        Try
            dgv_SalesVchData.Rows(Ind).Cells("CreditPeriod").Value = txt_CreditPeriod.Text
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Calling ToString on a cell whose Value is Nothing throws. That exception is caught, so the
    ''' field keeps the reset value set above instead of stopping the remaining reads.
    ''' </summary>
    Protected Sub LoadFormData(ByVal Ind As Integer)
        ' Resets the fields so a failed cell read shows blank or today instead of the previous
        ' row. Ledger-wise narration, entered by, cost category, cost centre, place of supply and
        ' the bill-wise fields are reset as well.
        dtp_Date.Value = Date.Today.Date
        txt_Description.Text = ""
        ' txt_LedgerName is cleared here and refilled from the grid below in both modes.
        txt_LedgerName.Text = ""
        txt_VoucherNumber.Text = ""
        txt_VchTypes.Text = ""
        txt_Debit.Text = ""
        txt_Credit.Text = ""
        ' Debit and credit are re-enabled for every row, so a row never inherits a disabled state
        ' from the row shown before it.
        txt_Debit.Enabled = True
        txt_Credit.Enabled = True

        txt_TransactionType.Text = ""
        txt_insNo.Text = ""
        dtp_ValueDate.Value = Date.Today.Date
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
        txt_LedgerWiseNarration.Text = ""
        txt_EnteredBy.Text = ""
        txt_CostCategory.Text = ""
        txt_CostCentre.Text = ""
        txt_PlaceOfSupply.Text = ""
        cb_BillType.SelectedIndex = -1
        txt_RefName.Text = ""
        txt_BillDebit.Text = ""
        txt_BillCredit.Text = ""
        txt_CreditPeriod.Text = ""

        Try
            ' The string is converted to a Date on assignment, and text that does not parse
            ' throws, leaving today's date. Dates saved by SaveDataInDataGridView are
            ' culture-formatted text, so they parse back under the same culture.
            dtp_Date.Value = dgv_SalesVchData.Rows(Ind).Cells("TrDate").Value.ToString
        Catch : End Try
        Try
            If TallyDataConn = True Then
                ' Clearing first stops the previous row's selection from staying when this row's
                ' name is not among the items. Setting SelectedItem can raise
                ' SelectedIndexChanged, which copies the name. The next line then sets the text
                ' box directly, so it holds the grid value even when no combo item matches.
                cb_LedgerName.SelectedIndex = -1
                cb_LedgerName.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString
                txt_LedgerName.Text = dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString
            Else
                txt_LedgerName.Text = dgv_SalesVchData.Rows(Ind).Cells("Led_Name").Value.ToString
            End If
        Catch : End Try
        Try
            txt_VchTypes.Text = dgv_SalesVchData.Rows(Ind).Cells("VchType").Value.ToString
        Catch : End Try
        Try
            txt_VoucherNumber.Text = dgv_SalesVchData.Rows(Ind).Cells("VchNumber").Value.ToString()
        Catch : End Try
        Try
            txt_Debit.Text = dgv_SalesVchData.Rows(Ind).Cells("Debit").Value.ToString
        Catch : End Try
        Try
            txt_Credit.Text = dgv_SalesVchData.Rows(Ind).Cells("Credit").Value.ToString
        Catch : End Try
        Try
            txt_TransactionType.Text = dgv_SalesVchData.Rows(Ind).Cells("TransType").Value.ToString()
        Catch : End Try
        Try
            txt_Description.Text = dgv_SalesVchData.Rows(Ind).Cells("Narration").Value.ToString
        Catch : End Try
        Try
            dtp_ValueDate.Value = dgv_SalesVchData.Rows(Ind).Cells("ValueDate").Value.ToString
        Catch : End Try
        Try
            txt_insNo.Text = dgv_SalesVchData.Rows(Ind).Cells("ChequeNo").Value.ToString
        Catch : End Try
        Try
            txt_PartyLedgerName.Text = dgv_SalesVchData.Rows(Ind).Cells("PartyLedgerName").Value.ToString
        Catch : End Try
        Try
            txt_Address.Text = dgv_SalesVchData.Rows(Ind).Cells("Address").Value.ToString
        Catch : End Try
        Try
            txt_Statename.Text = dgv_SalesVchData.Rows(Ind).Cells("StateName").Value.ToString
        Catch : End Try
        Try
            txt_Country.Text = dgv_SalesVchData.Rows(Ind).Cells("Country").Value.ToString
        Catch : End Try
        Try
            txt_GSTIN.Text = dgv_SalesVchData.Rows(Ind).Cells("GSTIN").Value.ToString
        Catch : End Try
        Try
            txt_PAN.Text = dgv_SalesVchData.Rows(Ind).Cells("PAN").Value.ToString()
        Catch : End Try
        Try
            txt_PlaceOfSupply.Text = dgv_SalesVchData.Rows(Ind).Cells("PlaceofSupply").Value.ToString()
        Catch : End Try
        Try
            txt_CSTNo.Text = dgv_SalesVchData.Rows(Ind).Cells("CSTNo").Value.ToString
        Catch : End Try
        Try
            txt_VAtTinNo.Text = dgv_SalesVchData.Rows(Ind).Cells("VATTinNo").Value.ToString
        Catch : End Try
        Try
            txt_SupDate.Text = dgv_SalesVchData.Rows(Ind).Cells("SupplierDate").Value.ToString
        Catch : End Try
        Try
            txt_SupInvoice.Text = dgv_SalesVchData.Rows(Ind).Cells("SupplierInvoice").Value.ToString
        Catch : End Try
        Try
            txt_IsAdvRct.Text = dgv_SalesVchData.Rows(Ind).Cells("IsAdvanceReceipt").Value.ToString
        Catch : End Try
        Try
            txt_GSTRegType.Text = dgv_SalesVchData.Rows(Ind).Cells("GSTRegisterationType").Value.ToString
        Catch : End Try
        Try
            txt_BuyerName.Text = dgv_SalesVchData.Rows(Ind).Cells("BuyerName").Value.ToString
        Catch : End Try
        Try
            txt_LedgerWiseNarration.Text = dgv_SalesVchData.Rows(Ind).Cells("LedgerWiseNarration").Value.ToString
        Catch : End Try
        Try
            txt_ReferenceNumber.Text = dgv_SalesVchData.Rows(Ind).Cells("ReferenceNo").Value.ToString
        Catch : End Try
        Try
            txt_EnteredBy.Text = dgv_SalesVchData.Rows(Ind).Cells("EnteredBy").Value.ToString
        Catch : End Try
        Try
            txt_CostCategory.Text = dgv_SalesVchData.Rows(Ind).Cells("CostCategory").Value.ToString
        Catch : End Try
        Try
            txt_CostCentre.Text = dgv_SalesVchData.Rows(Ind).Cells("CostCentre").Value.ToString
        Catch : End Try

        ' A stored bill type that matches no combo item leaves the selection unchanged, which
        ' after the reset above means nothing is selected.
        Try
            cb_BillType.SelectedItem = dgv_SalesVchData.Rows(Ind).Cells("BillType").Value.ToString
        Catch : End Try
        Try
            txt_RefName.Text = dgv_SalesVchData.Rows(Ind).Cells("BillRefName").Value.ToString
        Catch : End Try
        Try
            txt_BillDebit.Text = dgv_SalesVchData.Rows(Ind).Cells("BWDebit").Value.ToString
        Catch : End Try
        Try
            txt_BillCredit.Text = dgv_SalesVchData.Rows(Ind).Cells("BWCredit").Value.ToString
        Catch : End Try
        Try
            txt_CreditPeriod.Text = dgv_SalesVchData.Rows(Ind).Cells("CreditPeriod").Value.ToString()
        Catch : End Try
    End Sub
    ''' <summary>
    ''' The prompt is added at index 0 before the connection opens, so if the load fails the combo
    ''' box holds only the prompt. The exception then reaches the inner catch in Load, which shows
    ''' its message. The reader, command and connection are released in Finally even when opening or
    ''' reading fails.
    ''' </summary>
    Protected Sub LoadLedgers()
        cb_LedgerName.Items.Add("----------Select Ledger Name----------")
        Dim conn As OdbcConnection = Nothing
        Dim list As New List(Of String)
        ' The DSN is chosen by pointer size, so a 32-bit process uses the 32-bit DSN and a 64-bit
        ' process the 64-bit one. Both use port 9000 on the local machine.
        If (IntPtr.Size = 4) Then 'If process is 32Bit
            conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf (IntPtr.Size = 8) Then 'If process is 64Bit
            conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If
        ' Returns ledger names in name order; only the first column of each row is read below.
        Dim str As String = "Select $Name from Ledger order by $Name"
        Dim cmd As OdbcCommand = New OdbcCommand(str)
        Dim dr As OdbcDataReader = Nothing
        Try
            conn.Open()
            cmd.Connection = conn
            dr = cmd.ExecuteReader()
            While dr.Read()
                list.Add(dr(0).ToString())
            End While
        Finally
            If dr IsNot Nothing Then dr.Close()
            cmd.Dispose()
            conn.Dispose()
        End Try
        Dim second As New List(Of String)
        ' Distinct keeps the first occurrence of each name in its original order. For example,
        ' Bank, Bank, Cash becomes Bank, Cash, so the sorted order from the query is kept.
        second.AddRange(list.Distinct())
        For i As Integer = 0 To second.Count - 1
            cb_LedgerName.Items.Add(second(i).ToString())
        Next
    End Sub
    Private Sub btn_Cancel_Click(sender As Object, e As EventArgs) Handles btn_Cancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Moves back without calling SaveDataInDataGridView, so edits made on the current row are not
    ''' written to the grid. lastViewedIndex is also left unchanged. Save and Next is re-enabled
    ''' because a later row now exists. Going from 1 to 0 disables Previous.
    ''' </summary>
    Private Sub btn_Previous_Click(sender As Object, e As EventArgs) Handles btn_Previous.Click
        Try
            Indx = Indx - 1
            LoadFormData(Indx)
            btn_saveAndNext.Enabled = True
            If Indx = 0 Then btn_Previous.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Index 0 is the prompt added by LoadLedgers, and -1 means nothing is selected; neither is
    ''' copied.
    ''' </summary>
    Private Sub cb_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_LedgerName.SelectedIndexChanged
        ErrorProvider1.Clear()
        Try
            ' Skips the copy when nothing or the prompt is selected, so clearing the selection
            ' leaves the last ledger name in the text box.
            If cb_LedgerName.SelectedIndex > 0 Then
                txt_LedgerName.Text = cb_LedgerName.SelectedItem.ToString
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub cb_VoucherType_SelectedIndexChanged(sender As Object, e As EventArgs)
        ErrorProvider1.Clear()
    End Sub
    ''' <summary>
    ''' Editing credit, debit or voucher number clears every error mark on the form, not only the
    ''' mark on that control.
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
    ''' When the selection is cleared, SelectedItem is Nothing and ToString throws. The catch then
    ''' leaves the text box with its previous value.
    ''' </summary>
    Private Sub cb_GStRegtype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_GStRegtype.SelectedIndexChanged
        Try
            txt_GSTRegType.Text = cb_GStRegtype.SelectedItem.ToString
        Catch ex As Exception

        End Try
    End Sub
End Class
