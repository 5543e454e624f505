' Handles the form's import-option controls: opening an Excel workbook through the add-in's
' Application object, listing its worksheets, reloading column details whenever the workbook or
' sheet changes, and auto-selecting bill-wise mapping combos by matching item text. Opening a file
' takes two steps: btn_BrowsePath_Click closes the workbook named in txt_BrowsePath and shows
' OpenFileDialog1, then the FileOk handler opens the chosen file, fills cb_worksheets and calls
' loadcolumndetails. Company names come either from an ODBC query in GetCompanyNames, when
' CheckIfTallyOpen leaves TallyNtOpen other than "Yes", or from a free-text box. The other
' handlers keep check lists single-choice, rebuild the deductions list from lstNumMoney, add or
' reselect tab pages, and close combo drop-downs on key presses.
Imports System.Data.Odbc
Imports System.IO
Imports Microsoft.Office.Interop
Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

#Region "Import Bank Statement"

    ''' <summary>
    ''' Only the checked transition does anything. Unchecking leaves the tab control, the browse
    ''' group and the delete button as they were.
    ''' </summary>
    Private Sub rb_ImportBankStatement_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rb_ImportBankStatement.CheckedChanged
        If rb_ImportBankStatement.Checked Then
            Me.TabControl1.Enabled = True
            grp_BrowseData.Visible = True
            btn_DeleteUnwantedRows.Enabled = True
        End If
    End Sub

    Private Sub btn_BrowsePath_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_BrowsePath.Click
        Try
            Try
                ' The previous workbook is found by its file name alone, because the Workbooks
                ' collection is keyed by name. It is closed with alerts off so no save prompt
                ' appears. If no workbook of that name is open, the error is ignored and
                ' DisplayAlerts can stay False until the end of the method turns it back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Call Globals.ThisAddIn.Application.Workbooks(Path.GetFileName(txt_BrowsePath.Text)).Close()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception

            End Try

            'FileDialog
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "Excel Files (*.xlsx)|*.xlsx|All files (*.*)|*.*"
            ' The file is not opened here. OpenFileDialog1_FileOk opens it, and the dialog raises
            ' that event only when the user confirms a file. The .xlsx filter is listed first, so
            ' it is the default.
            OpenFileDialog1.ShowDialog()
        Catch ex As Exception

        End Try
        ' This is set again outside both Try blocks because the inner close turns DisplayAlerts
        ' off and may fail before turning it back on.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        Try
            Dim Old_filepath As String
            Old_filepath = Nothing
            Try
                ' If no workbook is active, reading the name throws and Old_filepath stays
                ' Nothing.
                Old_filepath = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            Catch ex As Exception
            End Try

            txt_BrowsePath.Text = OpenFileDialog1.FileName
            ' These form-level fields come from the chosen path. For C:\Data\Bank.xlsx, Extension
            ' is .xlsx, dirName is C:\Data and NewFileName is the full path.
            Extension = Path.GetExtension(txt_BrowsePath.Text)
            dirName = Path.GetDirectoryName(txt_BrowsePath.Text)
            NewFileName = txt_BrowsePath.Text

            'Open Workbook
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Try
                ' If the open fails, the path box is cleared and the error is rethrown. The outer
                ' handler then turns ScreenUpdating back on and shows the message, and the
                ' worksheet list and column details are not reloaded.
                Globals.ThisAddIn.Application.Workbooks.Open(txt_BrowsePath.Text)
            Catch ex As Exception
                txt_BrowsePath.Text = ""
                Throw
            End Try

            'Get worksheet name in combo box
            Try
                ' Workbooks.Open makes the new file the active workbook, so this lists its sheets.
                cb_worksheets.Items.Clear()
                For Each sheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                    cb_worksheets.Items.Add(sheet.Name)
                Next
                ' Items.Clear left the index at -1, so setting it to 0 raises
                ' cb_worksheets_SelectedIndexChanged. That handler activates the first sheet,
                ' converts text fields and loads column details for it.
                cb_worksheets.SelectedIndex = 0
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            ' Activate brings this form back to the front after Excel opens the workbook.
            ' loadcolumndetails is then called once more for the active sheet.
            Activate()
            Call loadcolumndetails()
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message)
        End Try

    End Sub


    Private Sub cb_CompanyName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_CompanyName.SelectedIndexChanged
        Try
            ' This copies the chosen company into txt_CompanyName, so the text box holds the name
            ' even while it is hidden behind the combo. A Nothing selection throws here and is
            ' ignored.
            txt_CompanyName.Text = cb_CompanyName.SelectedItem.ToString()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cb_worksheets_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_worksheets.SelectedIndexChanged

        Try
            ' The sheet is looked up by the name shown in the combo. ScreenUpdating is turned off
            ' after activation and is not turned back on in this handler; when the change comes
            ' from OpenFileDialog1_FileOk, that method restores it afterward.
            Globals.ThisAddIn.Application.Worksheets(cb_worksheets.SelectedItem.ToString()).Activate()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' ConvertTextFieldToNumeric runs before loadcolumndetails, so the column details are
            ' read from the sheet after it has been converted.
            Call ConvertTextFieldToNumeric()
            Call loadcolumndetails()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btn_DeleteUnwantedRows_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            'Delete Selected rows
            For Each item As DataGridViewRow In dgv_SalesData.SelectedRows
                ' Only the rows selected in the grid are removed. An empty selection does nothing.
                dgv_SalesData.Rows.Remove(item)
            Next
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "Import Salaries Data"
    Private Sub rb_salaries_CheckedChanged(sender As Object, e As EventArgs)
        ' This has no Handles clause, so no control event is bound to it in this declaration.
        grp_Salaries.Visible = True
        grp_Salaries.Dock = DockStyle.Fill
    End Sub

    Private Sub btn_AdditionalDetails_Click(sender As Object, e As EventArgs) Handles btn_AdditionalDetails.Click
        Try
            ' TabPage1 is added and selected, then the button hides itself so the page is not
            ' offered again. A failed add is ignored.
            Me.TabControl1.TabPages.Add(Me.TabPage1)
            Me.TabControl1.SelectedTab = TabPage1
            btn_AdditionalDetails.Visible = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub chk_BillWiseDetails_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_BillWiseDetails.CheckedChanged
        ' When the box is checked, each bill-wise combo is set to the first item whose lower-cased
        ' text contains a key word. For example, with items Date, Bill Debit, Amount, cb_BWDebit
        ' stops at index 1. A combo with no match keeps its current selection.
        If chk_BillWiseDetails.Checked = True Then
            Grp_BillWise.Visible = True
            Dim BillType As String = ""
            Try
                For i As Integer = 0 To cb_BillType.Items.Count - 1
                    BillType = ""
                    BillType = LCase(cb_BillType.Items(i).ToString)
                    ' LCase on both sides makes the match case-insensitive, so an item such as
                    ' BILLTYPE_CODE also matches.
                    If BillType.Contains(LCase("BillType")) = True Then
                        cb_BillType.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim Ref_Name As String = ""
            Try
                For i As Integer = 0 To cb_RefName.Items.Count - 1
                    Ref_Name = ""
                    Ref_Name = LCase(cb_RefName.Items(i).ToString)
                    ' The key word "ref" is short, so any item containing it, such as Reference or
                    ' Prefix, is taken if it comes first in the list.
                    If Ref_Name.Contains(LCase("Ref")) = True Then
                        cb_RefName.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            Dim Bill_Debit As String = ""
            Try
                For i As Integer = 0 To cb_BWDebit.Items.Count - 1
                    Bill_Debit = ""
                    Bill_Debit = LCase(cb_BWDebit.Items(i).ToString)
                    ' Both spellings are tested on the same item before moving to the next one.
                    ' The first item matching either spelling wins.
                    If Bill_Debit.Contains(LCase("BillDebit")) = True Then
                        cb_BWDebit.SelectedIndex = i
                        Exit For
                    ElseIf Bill_Debit.Contains(LCase("Bill Debit")) = True Then
                        cb_BWDebit.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim Bill_Credit As String = ""
            Try
                For i As Integer = 0 To cb_BWCredit.Items.Count - 1
                    Bill_Credit = ""
                    Bill_Credit = LCase(cb_BWCredit.Items(i).ToString)
                    If Bill_Credit.Contains(LCase("BillCredit")) = True Then
                        cb_BWCredit.SelectedIndex = i
                        Exit For
                    ElseIf Bill_Credit.Contains(LCase("Bill Credit")) = True Then
                        cb_BWCredit.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try

            Dim Credit_Period As String = ""
            Try
                For i As Integer = 0 To cb_CreditPeriod.Items.Count - 1
                    Credit_Period = ""
                    Credit_Period = LCase(cb_CreditPeriod.Items(i).ToString)
                    If Credit_Period.Contains(LCase("CreditPeriod")) = True Then
                        cb_CreditPeriod.SelectedIndex = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
        Else
            Grp_BillWise.Visible = False
            ' Each bill-wise combo that holds at least one item is reset to its first item. An
            ' empty combo is left as it is.
            If cb_BillType.Items.Count > 0 Then cb_BillType.SelectedIndex = 0
            If cb_RefName.Items.Count > 0 Then cb_RefName.SelectedIndex = 0
            If cb_BWDebit.Items.Count > 0 Then cb_BWDebit.SelectedIndex = 0
            If cb_BWCredit.Items.Count > 0 Then cb_BWCredit.SelectedIndex = 0
            If cb_CreditPeriod.Items.Count > 0 Then cb_CreditPeriod.SelectedIndex = 0
        End If

    End Sub

    Private Sub chk_LoadTallyData_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chk_LoadTallyData.CheckedChanged
        If chk_LoadTallyData.Checked = True Then
            'create a conditional statement for combobox

            Try

                'check whether tally is open or not
                CheckIfTallyOpen()

                If TallyNtOpen = "Yes" Then
                    chk_LoadTallyData.Checked = False
                Else

                    ' If GetCompanyNames throws, the visibility swap below is skipped and the
                    ' catch only turns ScreenUpdating back on, so the combo stays hidden.
                    Call Me.GetCompanyNames()

                    cb_CompanyName.Visible = True
                    txt_CompanyName.Visible = False
                End If

            Catch ex As Exception
                Globals.ThisAddIn.Application.ScreenUpdating = True
            End Try

            ' Selecting the first company raises cb_CompanyName_SelectedIndexChanged, which copies
            ' the name into txt_CompanyName. This step runs even when loading failed.
            If cb_CompanyName.Items.Count > 0 Then
                cb_CompanyName.SelectedIndex = 0
            End If

        Else
            txt_CompanyName.Visible = True
            cb_CompanyName.Visible = False
            ' Unchecking always resets the name to a fixed default, which replaces any name typed
            ' or chosen before.
            txt_CompanyName.Text = "ABC Enterprises"

        End If
    End Sub


    Private Sub chkl_SelectEarnings_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles chkl_SelectEarnings.ItemCheck
        ' For selecting all Earning columns use Multiple earning radiobutton else use the single earning radiobutton
        Dim idx As Integer
        ' This makes the list single-choice while rb_SingleEarning is checked. ItemCheck fires
        ' before the new state is applied, so unchecking every other index here leaves only
        ' e.Index checked. Each SetItemChecked(idx, False) raises ItemCheck again with NewValue
        ' Unchecked, and that call changes nothing.
        If rb_SingleEarning.Checked = True Then
            If e.NewValue = CheckState.Checked Then
                For idx = 0 To chkl_SelectEarnings.Items.Count - 1
                    If (e.Index = idx) Then

                    Else
                        chkl_SelectEarnings.SetItemChecked(idx, False)
                    End If
                Next

            End If
            Exit Sub
        End If

    End Sub

    Private Sub chkl_SelectEarnings_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkl_SelectEarnings.SelectedIndexChanged
        Try
            ' In multiple mode, the deductions list is rebuilt as lstNumMoney minus the checked
            ' earnings, kept in lstNumMoney order. For example, if lstNumMoney is Basic, HRA, PF
            ' and Basic is checked, the deductions become HRA, PF.
            If rb_MultipleEarning.Checked = True Then
                chkl_SelectDeductions.Items.Clear()
                For i As Integer = 0 To lstNumMoney.Count - 1
                    If chkl_SelectEarnings.CheckedItems.Contains(lstNumMoney.Item(i)) = True Then
                    Else
                        chkl_SelectDeductions.Items.Add(lstNumMoney.Item(i))
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub rb_SingleEarning_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rb_SingleEarning.CheckedChanged
        ' UnSelectAll is called for the earnings list on every change of this radio button, in
        ' either direction. In single mode the deductions list offers every lstNumMoney item,
        ' because the single earning is not taken out of it.
        UnSelectAll(chkl_SelectEarnings)
        If rb_SingleEarning.Checked = True Then
            chkl_SelectDeductions.Items.Clear()
            For i As Integer = 0 To lstNumMoney.Count - 1
                chkl_SelectDeductions.Items.Add(lstNumMoney.Item(i))
            Next
        End If
    End Sub

    Private Sub btn_Help_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Help.Click
        Try

            ' This opens the Salaries.html topic of the help file named by TCAAT_gReHelpFile. Any
            ' error is ignored.
            Call Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Salaries.html")


        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_SelectCostCentres_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_SelectCostCentres.Click

        Try

            Try
                ' Removing before adding keeps tab_selCC in the TabControl once and moves it to
                ' the last position. Each step has its own handler, so a failure in one still lets
                ' the other step and the selection run.
                Me.TabControl1.TabPages.Remove(tab_selCC)
            Catch ex As Exception

            End Try
            Try
                Me.TabControl1.TabPages.Add(tab_selCC)
            Catch ex As Exception

            End Try

            Me.TabControl1.SelectedTab = tab_selCC
        Catch ex As Exception

        End Try


    End Sub

    Private Sub chkl_CostCategory_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles chkl_CostCategory.ItemCheck
        Dim idx As Integer
        ' This applies the same single-choice rule as the earnings list, but always: checking any
        ' category unchecks all the others.
        If e.NewValue = CheckState.Checked Then
            For idx = 0 To chkl_CostCategory.Items.Count - 1
                If (e.Index = idx) Then
                Else
                    chkl_CostCategory.SetItemChecked(idx, False)
                End If
            Next

        End If

    End Sub

    Private Sub chkl_CostCentre_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles chkl_CostCentre.ItemCheck
        Dim idx As Integer
        ' Cost centres follow the same rule, so only one item stays checked.
        If e.NewValue = CheckState.Checked Then
            For idx = 0 To chkl_CostCentre.Items.Count - 1
                If (e.Index = idx) Then
                Else
                    chkl_CostCentre.SetItemChecked(idx, False)
                End If
            Next

        End If

    End Sub
#End Region

    'To Get Company Names From Tally
    Protected Sub GetCompanyNames()
        Dim compName As New List(Of String)
        Dim autoComp As New AutoCompleteStringCollection()
        Dim cnTallySales As OdbcConnection = Nothing
        Try
            cb_CompanyName.DropDownStyle = ComboBoxStyle.DropDown
            cb_CompanyName.Items.Clear()

            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source name
            ' follows the bitness of the running process. Both connection strings use port 9000 on
            ' the local machine.
            If IntPtr.Size = 4 Then
                'The flag is 32 bit Operating system
                cnTallySales = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            ElseIf IntPtr.Size = 8 Then
                'The flag is 64 bit Operating System
                cnTallySales = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If

            Dim list As New List(Of String)
            ' The query returns one row per company. The first column of each row is read as text.
            Dim PartyQuery As String = "Select $Name From Company"
            Dim comPartyGrpSales As New OdbcCommand(PartyQuery)
            cnTallySales.Open()
            comPartyGrpSales.Connection = cnTallySales
            Dim readerPartyGrpSales As OdbcDataReader = comPartyGrpSales.ExecuteReader
            While readerPartyGrpSales.Read()
                list.Add(readerPartyGrpSales.Item(0).ToString)
            End While
            Dim listFinal As New List(Of String)
            ' Distinct drops repeated names, so a name returned twice appears once in the combo
            ' and in the autocomplete list.
            listFinal.AddRange(list.Distinct)
            For i As Integer = 0 To listFinal.Count - 1
                cb_CompanyName.Items.Add(listFinal.Item(i).ToString)
                compName.Add(listFinal.Item(i).ToString)
            Next
            autoComp.AddRange(compName.ToArray())
            ' The same names feed both the combo items and the autocomplete source, so typed text
            ' is suggested and completed only from the loaded companies.
            cb_CompanyName.AutoCompleteCustomSource = autoComp
            cb_CompanyName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
            cb_CompanyName.AutoCompleteSource = AutoCompleteSource.CustomSource
            cnTallySales.Close()

        Catch ex As Exception
            ' Reported, and passed on so the caller keeps the company name text box.
            MessageBox.Show(ex.Message)
            Throw
        Finally
            ' Finally closes the connection whether or not an error occurred. Calling Close on an
            ' already closed OdbcConnection has no effect, so the earlier close after reading does
            ' not conflict with it.
            If cnTallySales IsNot Nothing Then cnTallySales.Close()
        End Try
    End Sub

#Region "Disable Keydown Event"
    Private Sub cb_SelectDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SelectDate.KeyDown
        ' Each KeyDown handler in this region closes its combo's drop-down list whenever a key is
        ' pressed in it, so typing never leaves the list open. The key press itself still reaches
        ' the combo.
        cb_SelectDate.DroppedDown = False
    End Sub


    Private Sub cb_employeeName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_employeeName.KeyDown
        cb_employeeName.DroppedDown = False
    End Sub

    Private Sub Cbo_LedgerWiseNarration_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerWiseNarration.KeyDown
        Cbo_LedgerWiseNarration.DroppedDown = False
    End Sub
    Private Sub cb_SalaryPayable_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SalaryPayable.KeyDown
        cb_SalaryPayable.DroppedDown = False
    End Sub


    '---------------BillWise------------------
    Private Sub cb_TransType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_TransType.KeyDown
        ' The bill-wise combos below get the same drop-down closing on any key.
        cb_TransType.DroppedDown = False
    End Sub

    Private Sub cb_PartyName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_PartyName.KeyDown
        cb_PartyName.DroppedDown = False
    End Sub

    Private Sub cb_BuyerName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BuyerName.KeyDown
        cb_BuyerName.DroppedDown = False
    End Sub

    Private Sub cb_ValueDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_ValueDate.KeyDown
        cb_ValueDate.DroppedDown = False
    End Sub

    Private Sub cb_SalesRefNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_SalesRefNo.KeyDown
        cb_SalesRefNo.DroppedDown = False
    End Sub

    Private Sub cb_EnteredBy_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_EnteredBy.KeyDown
        cb_EnteredBy.DroppedDown = False
    End Sub

    Private Sub cb_InstNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_InstNo.KeyDown
        cb_InstNo.DroppedDown = False
    End Sub

    Private Sub cb_BillDueDate_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BillDueDate.KeyDown
        cb_BillDueDate.DroppedDown = False
    End Sub

    Private Sub cb_GSTIN_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_GSTIN.KeyDown
        cb_GSTIN.DroppedDown = False
    End Sub

    Private Sub cb_GSTRegType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_GSTRegType.KeyDown
        cb_GSTRegType.DroppedDown = False
    End Sub

    Private Sub cb_Pan_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Pan.KeyDown
        cb_Pan.DroppedDown = False
    End Sub

    Private Sub cb_VatTinNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_VatTinNo.KeyDown
        cb_VatTinNo.DroppedDown = False
    End Sub

    Private Sub cb_CSTNo_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CSTNo.KeyDown
        cb_CSTNo.DroppedDown = False
    End Sub

    Private Sub cb_Address1_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Address1.KeyDown
        cb_Address1.DroppedDown = False
    End Sub

    Private Sub cb_StateName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_StateName.KeyDown
        cb_StateName.DroppedDown = False
    End Sub

    Private Sub cb_Country_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_Country.KeyDown
        cb_Country.DroppedDown = False
    End Sub

    Private Sub cb_PlaceOfSupply_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_PlaceOfSupply.KeyDown
        cb_PlaceOfSupply.DroppedDown = False
    End Sub

    Private Sub cb_BillType_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BillType.KeyDown
        cb_BillType.DroppedDown = False
    End Sub

    Private Sub cb_RefName_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_RefName.KeyDown
        cb_RefName.DroppedDown = False
    End Sub

    Private Sub cb_CreditPeriod_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_CreditPeriod.KeyDown
        cb_CreditPeriod.DroppedDown = False
    End Sub

    Private Sub cb_BWDebit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BWDebit.KeyDown
        cb_BWDebit.DroppedDown = False
    End Sub

    Private Sub cb_BWCredit_KeyDown(sender As Object, e As KeyEventArgs) Handles cb_BWCredit.KeyDown
        cb_BWCredit.DroppedDown = False
    End Sub

#End Region

#Region "Tips For Excel"
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' The tip form is shown modally, so this form waits until it closes.
        Dim FRM_TIP As New Frm_TCAAT_TipOftheDay
        FRM_TIP.ShowDialog()
    End Sub
#End Region

#Region "Date"
    Private Sub RB_Date_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RB_Date.CheckedChanged
        Try
            ' Choosing a fixed date shows the date picker and hides the date-column combo, and
            ' RB_Date_ColumnName reverses this. Only the checked button acts, because the radio
            ' button being unchecked also raises its own event.
            If RB_Date.Checked = True Then
                DTP_Date_Column_Value.Visible = True
                cb_SelectDate.Visible = False
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RB_Date_ColumnName_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RB_Date_ColumnName.CheckedChanged
        Try
            If RB_Date_ColumnName.Checked = True Then
                DTP_Date_Column_Value.Visible = False
                cb_SelectDate.Visible = True
            End If

        Catch ex As Exception

        End Try

    End Sub
#End Region

#Region "Multiple Files"
    Private Sub RB_Multiple_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RB_Multiple.CheckedChanged

        ' Checking opens the multiple-statement selection form modally. Unchecking does nothing,
        ' so the form opens again only when the button is unchecked and then checked again.
        If RB_Multiple.Checked = True Then
            Dim FRM_Multiple As New Frm_SelectMultipleBankstatements
            FRM_Multiple.ShowDialog()

        Else

        End If

        Exit Sub

    End Sub
#End Region


End Class
