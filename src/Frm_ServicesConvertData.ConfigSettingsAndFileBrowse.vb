' Loads a saved column-mapping configuration from an Access database into this form, keeps the
' credit-side pickers in step with the debit-side choices, switches between Tally-connected and
' manual company entry, and opens a chosen Excel workbook in the host Excel application so its
' worksheets can be listed. Several handlers share module-level state: gCFOrderFields, gCFNum and
' gCFMoney supply column names, and ConnectTally_Status, TallyNtOpen, Extension, dirName and
' NewFileName carry results to other code. Order matters when loading a configuration, because
' setting a debit combo raises its change handler, which rebuilds the matching credit list before
' the stored credit value is applied. Browsing closes the workbook named in txt_BrowsePath first,
' and the FileOk handler then opens the new file.
Imports System.ComponentModel
Imports System.IO
Imports System.Security.Permissions
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools

Imports Newtonsoft.Json
Imports Mixpanel
Imports Newtonsoft.Json.Linq
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Mail
Imports WINCER_PF

Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the ServicesConfiguration row whose CompanyName equals the selected item into locals,
    ''' then applies them to the controls after the connection is closed. If several rows match,
    ''' later rows overwrite earlier ones, so the last row read wins. If none match, every local
    ''' stays Nothing.
    ''' </summary>
    Private Sub cb_selectConfigSettings_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_selectConfigSettings.SelectedIndexChanged
        ' EndPrb is called on both the success path and the outer failure path, so any new exit
        ' from this method must also call it.
        processThread.Show("Loading settings...Please wait")
        Dim CompanyName As String = Nothing
        Dim VchDate As String = Nothing
        Dim VchNumber As String = Nothing
        Dim VchType As String = Nothing
        Dim DrOpt As String = Nothing
        Dim DrParty As String = Nothing
        Dim DrAmt As String = Nothing
        Dim DrDetails As String = Nothing
        Dim CrOpt As String = Nothing
        Dim CrParty As String = Nothing
        Dim CrAmt As String = Nothing
        Dim CrDetails As String = Nothing
        Dim TransType As String = Nothing
        Dim PartyName As String = Nothing
        Dim BuyerName As String = Nothing
        Dim BillDueDate As String = Nothing
        Dim InvoiceNo As String = Nothing
        Dim EnteredBy As String = Nothing
        Dim GSTIN As String = Nothing
        Dim GSTRegType As String = Nothing
        Dim Pan As String = Nothing
        Dim VatTinNo As String = Nothing
        Dim CSTNo As String = Nothing
        Dim Address1 As String = Nothing
        Dim Country As String = Nothing
        Dim StateName As String = Nothing
        Dim PlaceOfSupply As String = Nothing
        Dim CostCategory As String = Nothing
        Dim CostCentre As String = Nothing
        Dim CCDebit As String = Nothing
        Dim CCCredit As String = Nothing
        Dim BillType As String = Nothing
        Dim BillRefName As String = Nothing
        Dim CreditPeriod As String = Nothing
        Dim BWDebit As String = Nothing
        Dim BWCredit As String = Nothing
        Dim ItemName As String = Nothing
        Dim Rate As String = Nothing
        Dim Quantity As String = Nothing
        Dim ItemLedger As String = Nothing
        Dim UOM As String = Nothing
        Dim Godown As String = Nothing
        Dim AddLed_Dr As String = Nothing
        Dim AddLed_Cr As String = Nothing

        Dim ServiceCon_Conn As New OleDbConnection
        Try
            ' The database is found under pfFolderPath in a fixed WINCER\T_CAAT subfolder. A
            ' failure to open it drops to the outer catch, which shows the error and skips every
            ' control update.
            Dim str As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & pfFolderPath & "\WINCER\T_CAAT\E2TDB.mdb;Jet OLEDB:Database Password=;"
            ServiceCon_Conn = New OleDbConnection(str)
            ServiceCon_Conn.Open()
            Dim ServConStr = ""
            Try

                ' The column order here must match reader indexes 0 to 43 below, so adding or
                ' moving a column means renumbering every reader(n) line. OLE DB parameters are
                ' positional: the ? is bound by position, not by the "@CompanyName" name.
                ServConStr = "Select CompanyName,VchDate,VoucherNumber,VoucherType,DebitDetailsOption,DebitPartyName,DebitAmount,DebitDetails,CreditDetailsOption,CreditPartyName,CreditAmount,CreditDetails,TransType,PartyName,BuyerName,BillDueDate,InvoiceNo,EnteredBy,GSTIN,GSTRegType,Pan,VatTinNo,CSTNo,Address1,Country,StateName,PlaceOfSupply,CostCategory,CostCentre,CCDebit,CCCredit,BillType,BillRefName,CreditPeriod,BWDebit,BWCredit,ItemName,Rate,Quantity,ItemLedger,UOM,Godown,AddLed_Dr,AddLed_Cr from ServicesConfiguration where CompanyName = ?"
                Dim cmd1 As New OleDbCommand(ServConStr)
                ' SelectedItem.ToString throws when nothing is selected. The inner catch then
                ' closes the connection, and the method goes on with every local still Nothing.
                cmd1.Parameters.AddWithValue("@CompanyName", cb_selectConfigSettings.SelectedItem.ToString)
                cmd1.Connection = ServiceCon_Conn
                Dim reader As OleDbDataReader = cmd1.ExecuteReader
                While reader.Read()

                    ' ToString turns a DBNull column into an empty string, so a stored null
                    ' arrives as "" rather than Nothing.
                    CompanyName = reader(0).ToString
                    VchDate = reader(1).ToString
                    VchNumber = reader(2).ToString
                    VchType = reader(3).ToString
                    DrOpt = reader(4).ToString
                    DrParty = reader(5).ToString
                    DrAmt = reader(6).ToString
                    DrDetails = reader(7).ToString
                    CrOpt = reader(8).ToString
                    CrParty = reader(9).ToString
                    CrAmt = reader(10).ToString
                    CrDetails = reader(11).ToString
                    TransType = reader(12).ToString
                    PartyName = reader(13).ToString
                    BuyerName = reader(14).ToString
                    BillDueDate = reader(15).ToString
                    InvoiceNo = reader(16).ToString
                    EnteredBy = reader(17).ToString
                    GSTIN = reader(18).ToString
                    GSTRegType = reader(19).ToString
                    Pan = reader(20).ToString
                    VatTinNo = reader(21).ToString
                    CSTNo = reader(22).ToString
                    Address1 = reader(23).ToString
                    Country = reader(24).ToString
                    StateName = reader(25).ToString
                    PlaceOfSupply = reader(26).ToString
                    CostCategory = reader(27).ToString
                    CostCentre = reader(28).ToString
                    CCDebit = reader(29).ToString
                    CCCredit = reader(30).ToString
                    BillType = reader(31).ToString
                    BillRefName = reader(32).ToString
                    CreditPeriod = reader(33).ToString
                    BWDebit = reader(34).ToString
                    BWCredit = reader(35).ToString
                    ItemName = reader(36).ToString
                    Rate = reader(37).ToString
                    Quantity = reader(38).ToString
                    ItemLedger = reader(39).ToString
                    UOM = reader(40).ToString
                    Godown = reader(41).ToString
                    AddLed_Dr = reader(42).ToString
                    AddLed_Cr = reader(43).ToString

                End While
                ' The connection is closed before any control is touched, so change handlers
                ' raised by the assignments below run without it open.
                ServiceCon_Conn.Close()
            Catch ex As Exception
                ServiceCon_Conn.Close()
            End Try
            txt_CompanyName.Text = CompanyName
            Try
                ' Each assignment has its own Try, so one failing control does not stop the rest
                ' from loading.
                cb_SelectJVDate.SelectedItem = VchDate
            Catch ex As Exception

            End Try
            Try
                cb_VchNumber.SelectedItem = VchNumber
            Catch ex As Exception

            End Try
            Try
                cb_vchType.SelectedItem = VchType
            Catch ex As Exception
            End Try

            ' Any DrOpt other than exactly "Single", including "" or Nothing, takes the
            ' multiple-debit path. Setting cb_DrPartyName and cb_DrAmt raises their change
            ' handlers, which clear and refill cb_CrPartyName and cb_CrAmt and auto-pick an item.
            ' These lines run before the credit block, so the stored credit choices overwrite
            ' those auto-picks.
            If DrOpt = "Single" Then
                rb_SingleDebit.Checked = True
                cb_DrPartyName.SelectedItem = DrParty
                cb_DrAmt.SelectedItem = DrAmt
            Else
                rb_MultipleDebit.Checked = True
                Dim SelectedOptionsList As New List(Of String)
                ' The details field holds column names joined by "*". For example,
                ' "Date*Narration" checks only the items whose text is exactly "Date" or
                ' "Narration"; every other item is unchecked.
                For Each s As String In Split(DrDetails, "*")
                    SelectedOptionsList.Add(s)
                Next
                ' Contains compares whole strings and is case-sensitive, so "date" in the stored
                ' text would not check an item shown as "Date".
                For i As Integer = 0 To chkl_AdditionalDetails.Items.Count - 1
                    chkl_AdditionalDetails.SetItemChecked(i, SelectedOptionsList.Contains(chkl_AdditionalDetails.Items(i).ToString))
                Next
            End If


            ' Same rule as the debit side: anything but "Single" selects the multiple-credit
            ' option. The credit details are matched against chkl_DrOrCr, not
            ' chkl_AdditionalDetails.
            If CrOpt = "Single" Then
                rb_SingleCredit.Checked = True
                cb_CrPartyName.SelectedItem = CrParty
                cb_CrAmt.SelectedItem = CrAmt
            Else
                rb_MultipleCredit.Checked = True
                Dim SelectedOptionsList As New List(Of String)
                ' Uses the same "*"-joined format as the debit details.
                For Each s As String In Split(CrDetails, "*")
                    SelectedOptionsList.Add(s)
                Next
                For i As Integer = 0 To chkl_DrOrCr.Items.Count - 1
                    chkl_DrOrCr.SetItemChecked(i, SelectedOptionsList.Contains(chkl_DrOrCr.Items(i).ToString))
                Next
            End If

            Try
                cb_TransType.SelectedItem = TransType
            Catch ex As Exception
            End Try

            Try
                cb_PartyLedgerName.SelectedItem = PartyName
            Catch ex As Exception
            End Try

            Try
                cb_BuyerName.SelectedItem = BuyerName
            Catch ex As Exception
            End Try

            Try
                cb_BillDueDate.SelectedItem = BillDueDate
            Catch ex As Exception
            End Try

            Try
                cb_PurchaseInvoiceNo.SelectedItem = InvoiceNo
            Catch ex As Exception
            End Try

            Try
                cb_EnteredBy.SelectedItem = EnteredBy
            Catch ex As Exception
            End Try

            Try
                cb_GSTIN.SelectedItem = GSTIN
            Catch ex As Exception
            End Try

            Try
                cb_GSTRegType.SelectedItem = GSTRegType
            Catch ex As Exception
            End Try

            Try
                cb_Pan.SelectedItem = Pan
            Catch ex As Exception
            End Try

            Try
                cb_VatTinNo.SelectedItem = VatTinNo
            Catch ex As Exception
            End Try

            Try
                cb_CSTNo.SelectedItem = CSTNo
            Catch ex As Exception
            End Try

            Try
                cb_Address1.SelectedItem = Address1
            Catch ex As Exception
            End Try

            Try
                cb_Country.SelectedItem = Country
            Catch ex As Exception
            End Try

            Try
                cb_StateName.SelectedItem = StateName
            Catch ex As Exception
            End Try

            Try
                cb_PlaceOfSupply.SelectedItem = PlaceOfSupply
            Catch ex As Exception
            End Try

            Try
                cb_Category.SelectedItem = CostCategory
            Catch ex As Exception
            End Try

            Try
                cb_CostCentre.SelectedItem = CostCentre
            Catch ex As Exception
            End Try

            Try
                cb_CCDebit.SelectedItem = CCDebit
            Catch ex As Exception
            End Try

            Try
                cb_CCCredit.SelectedItem = CCCredit
            Catch ex As Exception
            End Try

            Try
                cb_BillType.SelectedItem = BillType
            Catch ex As Exception
            End Try

            Try
                cb_RefName.SelectedItem = BillRefName
            Catch ex As Exception
            End Try

            Try
                cb_CreditPeriod.SelectedItem = CreditPeriod
            Catch ex As Exception
            End Try

            Try
                cb_BWDebit.SelectedItem = BWDebit
            Catch ex As Exception
            End Try

            Try
                cb_BWCredit.SelectedItem = BWCredit
            Catch ex As Exception
            End Try

            Try
                cb_ItemName.SelectedItem = ItemName
            Catch ex As Exception
            End Try

            Try
                cb_LedgerItem.SelectedItem = ItemLedger
            Catch ex As Exception
            End Try

            Try
                cb_UOM.SelectedItem = UOM
            Catch ex As Exception
            End Try

            Try
                cb_Rate.SelectedItem = Rate
            Catch ex As Exception
            End Try

            Try
                cb_Qty.SelectedItem = Quantity
            Catch ex As Exception
            End Try

            Try
                cb_Godown.SelectedItem = Godown
            Catch ex As Exception
            End Try

            Try
                ' CBool accepts "True", "False" or numeric text. Empty or other text throws and
                ' leaves the box as it was.
                Chk_AdditionalLedgers_Dr.Checked = CBool(AddLed_Dr)
            Catch ex As Exception

            End Try
            ' Same conversion as the debit flag above. Text that CBool cannot convert leaves the
            ' credit checkbox unchanged.
            Try
                Chk_AdditionalLedgers_Cr.Checked = CBool(AddLed_Cr)
            Catch ex As Exception

            End Try
            ' On success the progress display is ended here. Errors from the unguarded
            ' Single/Multiple blocks go to the outer catch instead.
            EndPrb()
        Catch ex As Exception
            EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' First shows the additional-ledger checkbox only when a real column is chosen. Then it
    ''' rebuilds the credit party list from gCFOrderFields without the debit column, so the same
    ''' column cannot serve both sides.
    ''' </summary>
    Private Sub cb_DrPartyName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_DrPartyName.SelectedIndexChanged
        Try
            If cb_DrPartyName.SelectedItem Is Nothing OrElse cb_DrPartyName.SelectedItem.ToString() = "----Select the column----" Then
                Chk_AdditionalLedgers_Dr.Visible = False
            Else
                Chk_AdditionalLedgers_Dr.Visible = True
            End If
        Catch ex As Exception

        End Try
        Try
            Dim SelectedIndexColumn As String
            Try
                ' ToString on a Nothing selection throws. The empty fallback means no field is
                ' excluded and the full list is offered.
                SelectedIndexColumn = cb_DrPartyName.SelectedItem.ToString
            Catch ex As Exception
                SelectedIndexColumn = ""
            End Try
            ' Clearing the list drops any previous credit selection, so changing the debit column
            ' always resets the credit choice.
            cb_CrPartyName.Items.Clear()
            For j As Integer = 0 To gCFOrderFields.Count - 1
                If Not gCFOrderFields(j).ToString = SelectedIndexColumn Then
                    ' "#" in a stored field name is shown as ".". The exclusion test above
                    ' compares the raw field name with the selected text.
                    cb_CrPartyName.Items.Add(gCFOrderFields(j).ToString.Replace("#", "."))
                End If
            Next

            Dim ColumnName = ""
            Try
                ' Picks the first item whose lowercased text contains "recipient name",
                ' "recipientname" or "name". "name" is part of the other two, so in effect the
                ' first item containing "name" is chosen. Example: items "Date", "Party Name",
                ' "Amount" select index 1. If nothing matches, no item is selected.
                For i As Integer = 0 To cb_CrPartyName.Items.Count - 1
                    ColumnName = ""
                    ColumnName = LCase(cb_CrPartyName.Items(i).ToString)
                    If ColumnName.Contains(LCase("Recipient Name")) Or ColumnName.Contains(LCase("RecipientName")) Or ColumnName.Contains(LCase("Name")) Then
                        cb_CrPartyName.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the credit amount list from gCFOrderFields, minus the chosen debit amount column.
    ''' Only fields listed in gCFNum or gCFMoney are kept, so only numeric or money columns are
    ''' offered.
    ''' </summary>
    Private Sub cb_DrAmt_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_DrAmt.SelectedIndexChanged
        Try
            Dim SelectedIndexColumn As String
            Try
                SelectedIndexColumn = cb_DrAmt.SelectedItem.ToString
            Catch ex As Exception
                SelectedIndexColumn = ""
            End Try
            cb_CrAmt.Items.Clear()
            For j As Integer = 0 To gCFOrderFields.Count - 1
                If Not gCFOrderFields(j).ToString = SelectedIndexColumn Then
                    If gCFNum.Contains(gCFOrderFields(j).ToString) Or gCFMoney.Contains(gCFOrderFields(j).ToString) Then
                        cb_CrAmt.Items.Add(gCFOrderFields(j).ToString.Replace("#", "."))
                    End If
                End If
            Next

            Dim ColumnName = ""

            Try
                For i As Integer = 0 To cb_CrAmt.Items.Count - 1
                    ColumnName = ""
                    ColumnName = LCase(cb_CrAmt.Items(i).ToString)
                    ' The first item containing "invoice value", "invoicevalue" or "total" is
                    ' selected. Example: items "Qty", "Sub Total", "Grand Total" select "Sub
                    ' Total" at index 1, because it comes first.
                    If ColumnName.Contains(LCase("Invoice Value")) Or ColumnName.Contains(LCase("InvoiceValue")) Or ColumnName.Contains(LCase("Total")) Then
                        cb_CrAmt.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When checked, it sets ConnectTally_Status to "Yes". CheckIfTallyOpen sets TallyNtOpen.
    ''' </summary>
    Private Sub chk_LoadTallyData_CheckedChanged(sender As Object, e As EventArgs) Handles chk_LoadTallyData.CheckedChanged
        If chk_LoadTallyData.Checked Then
            ConnectTally_Status = "Yes"
            Try
                CheckIfTallyOpen()
                ' Unchecking the box here re-enters this handler with Checked False, which runs
                ' the Else branch and restores manual entry. This outer call then still goes on to
                ' the voucher-type lines below.
                If TallyNtOpen = "Yes" Then
                    chk_LoadTallyData.Checked = False
                Else
                    GetCompanyNames()
                    cb_CompanyName.Visible = True
                    txt_CompanyName.Visible = False
                End If
            Catch ex As Exception
                ' On failure only Excel screen updating is restored. The company combo keeps
                ' whatever visibility it had.
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

            Try
                RB_VoucherType_Column.Checked = False
                ' Forces voucher types to come from the fixed list rather than a data column
                ' before Load_VoucherTypes runs.
                RB_VoucherType.Checked = True
                Load_VoucherTypes()
            Catch ex As Exception

            End Try
            If cb_CompanyName.Items.Count > 0 Then cb_CompanyName.SelectedIndex = 0
        Else
            ' Manual mode: the company name becomes a free-text box with a placeholder value, and
            ' the Tally voucher-type list is emptied and set to "Journal".
            ConnectTally_Status = "No"
            cb_vchType.DropDownStyle = ComboBoxStyle.DropDownList
            txt_CompanyName.Visible = True
            cb_CompanyName.Visible = False
            cb_vchType.Visible = True
            Cbo_Conect2TallyVchType.Items.Clear()
            Cbo_Conect2TallyVchType.Text = "Journal"
            txt_CompanyName.Text = "ABC Enterprises"
        End If
    End Sub

    Private Sub rb_ImportBankStatement_CheckedChanged(sender As Object, e As EventArgs) Handles rb_ImportBankStatement.CheckedChanged
        ' Only the checked state is handled. Unchecking does not disable the tab control or hide
        ' the browse group.
        If rb_ImportBankStatement.Checked = True Then
            Me.TabControl1.Enabled = True
            grp_BrowseData.Visible = True
            btn_DeleteUnwantedRows.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Before browsing, it closes the workbook previously opened from txt_BrowsePath. The workbook
    ''' is found by file name alone, and alerts are off, so no save prompt appears.
    ''' </summary>
    Private Sub btn_BrowsePath_Click(sender As Object, e As EventArgs) Handles btn_BrowsePath.Click
        Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Workbooks.Item throws when no open workbook has that name, for example when the
                ' path box is empty. That error is ignored so browsing can still go on.
                Globals.ThisAddIn.Application.Workbooks.Item(Path.GetFileName(txt_BrowsePath.Text)).Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

            End Try
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "Excel Files (*.xlsx)|*.xlsx|All files (*.*)|*.*"
            ' The dialog result is not checked. Opening the file happens in
            ' OpenFileDialog1_FileOk, which only fires when the user confirms, so Cancel leaves
            ' the current path and workbook list unchanged.
            OpenFileDialog1.ShowDialog()

        Catch ex As Exception

        End Try
        ' Restored after every path, including a failed close, because the close step turns alerts
        ' off.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub OpenFileDialog1_FileOk(sender As Object, e As CancelEventArgs) Handles OpenFileDialog1.FileOk
        Try
            Dim xlBook As String
            Try
                xlBook = Nothing
                xlBook = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception

            End Try
            ' The shared Extension, dirName and NewFileName fields are set from the chosen path
            ' before the open is attempted. They keep these values even if the open fails and the
            ' path box is cleared.
            txt_BrowsePath.Text = OpenFileDialog1.FileName
            Extension = Path.GetExtension(txt_BrowsePath.Text)
            dirName = Path.GetDirectoryName(txt_BrowsePath.Text)
            NewFileName = txt_BrowsePath.Text
            ' Screen updating is turned off while the workbook opens. Every later path, including
            ' the outer catch, turns it back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' On failure the path box is cleared and the error is rethrown to the outer catch,
                ' which shows it. FileOk is not cancelled, so the dialog still closes.
                Globals.ThisAddIn.Application.Workbooks.Open(txt_BrowsePath.Text)
            Catch ex As Exception
                txt_BrowsePath.Text = ""
                Throw
            End Try
            Try
                cb_worksheets.Items.Clear()
                ' A workbook just opened becomes the active one, so its sheets fill cb_worksheets.
                ' The Worksheets collection leaves out chart sheets.
                For Each ws In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                    cb_worksheets.Items.Add(ws.Name)
                Next
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' Brings this form back to the front after Excel opened the workbook.
            Activate()

            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
