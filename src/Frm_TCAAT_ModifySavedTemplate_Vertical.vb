' Shows one saved automation template, read from a local .mdb database through the ACE OLE DB
' provider, in read-only fields. It lets the user step through the functions saved under the same
' template name and re-run the report form that matches the function shown. Load first fills the
' company combo boxes from an ODBC company list, then reads the rows for Modify_SavedTemplateName.
' Next and Previous find the current function in Ary_SavedTemplateFuncName and reload the row for
' its neighbour. After each load, the company and function shown are copied into
' SavedTemplate_UpdateTblName and SavedTemplate_UpdateFuncName. Modify then sets
' SavedTemplate_UpdateStatus, selects the result sheet, records the workbook and sheet, opens the
' function's form and closes this one.
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Public Class Frm_TCAAT_ModifySavedTemplate_Vertical

    ''' <summary>
    ''' Function name, company and query text of the template currently shown, captured after each
    ''' load so they survive later edits to the controls.
    ''' </summary>
    Dim Del_FunctionName As String = Nothing
    Dim Del_CompanyName As String = Nothing
    Dim Del_SelectOption As String = Nothing
    ''' <summary>
    ''' Order matters: the company combo boxes must be filled before the template row is read,
    ''' because the row selects its company by setting SelectedItem to a value that must already be
    ''' among the items.
    ''' </summary>
    Private Sub Frm_TCAAT_ModifySavedTemplate_Vertical_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Control_Disabled()
        ' The placeholder text means no template was chosen, so nothing is read. The fields stay
        ' empty and Del_CompanyName stays Nothing, because SelectedItem is Nothing and the
        ' ToString call below throws.
        If Modify_SavedTemplateName = "--Please select Saved Templates--" Then
        Else
            Try
                Dim Ary_CompName As New ArrayList
                Dim Ary_CompNo As New ArrayList
                Try
                    'Company List
                    Dim resString As String = Nothing
                    Dim Tally_odbcconn As New System.Data.Odbc.OdbcConnection
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                        ' opened matches the bitness of the host process.
                        If IntPtr.Size = 4 Then
                            Tally_odbcconn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            Tally_odbcconn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;")
                        End If
                    Catch ex As Exception
                    End Try
                    Tally_odbcconn.Open()
                    Dim tallycmd As New Odbc.OdbcCommand("Select $Name, $CompanyNumber from ListOfCompanies", Tally_odbcconn)
                    Dim odbcReader As Odbc.OdbcDataReader = tallycmd.ExecuteReader
                    ' The two combo boxes are filled in step from the same rows, so index i of
                    ' Cbo_CompanyName and index i of Cbo_CompanyNo describe the same company.
                    While odbcReader.Read()
                        Cbo_CompanyName.Items.Add(odbcReader.Item(0))
                        Cbo_CompanyNo.Items.Add(odbcReader.Item(1))
                    End While
                    odbcReader.Close()
                    Tally_odbcconn.Close()
                Catch ex As Exception
                    ' Any failure opening or reading the company list ends Load here, before the
                    ' template is read. The fields stay empty, and the shared update names keep
                    ' whatever they held before.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
            Catch ex As Exception

            End Try
            Try
                Dim Wincer_odbcconn As New OleDbConnection
                Wincer_odbcconn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;"
                Wincer_odbcconn.Open()
                Dim resString As String = Nothing
                Dim TemplateName As String
                TemplateName = Modify_SavedTemplateName
                Dim Wincer_cmd As OleDbCommand = Nothing
                Dim Wincer_da As OleDbDataAdapter = Nothing
                Dim Wincer_ds As New DataSet()
                ' Columns are read back by position below, so their order here must stay in step
                ' with the Item(n) indexes used in the loop.
                resString = "Select [Function_Name],[CompanyName],[Query_SOAP_Req],[Cond],[CheckOptions],[MonthWise],[IncrVal],[VchType],[Task_Date],[StartDate],[EndDate],[TCT_Temp_ID],[CompanyNumber],[SavedTemplateName] From [TC_Auto_SaveTemplate] Where [SavedTemplateName] = ?"
                Dim Wincer_odbcReader As OleDbDataReader
                Using Wincer_SelectCmd As New OleDbCommand(resString)
                    Wincer_SelectCmd.Connection = Wincer_odbcconn
                    ' If(...) turns a Nothing template name into an empty string, so the single
                    ' positional ? placeholder always gets a string value.
                    Wincer_SelectCmd.Parameters.AddWithValue("@SavedTemplateName", If(Modify_SavedTemplateName, String.Empty))
                    'Step 3 Execuet wincer_odbcreader 
                    Wincer_odbcReader = Wincer_SelectCmd.ExecuteReader
                    ' Several rows can share one template name (one per function). Each row
                    ' overwrites every field, so after the loop the form shows the last row
                    ' returned.
                    While Wincer_odbcReader.Read = True
                        Txt_FunctionName.Text = Wincer_odbcReader.Item(0).ToString()
                        Cbo_CompanyName.SelectedItem = Wincer_odbcReader.Item(1).ToString()
                        RTxt_QuerySOAP.Text = Wincer_odbcReader.Item(2).ToString()
                        Txt_Condition.Text = Wincer_odbcReader.Item(3).ToString()
                        Txt_CheckOption.Text = Wincer_odbcReader.Item(4).ToString()
                        Txt_MonthWise.Text = Wincer_odbcReader.Item(5).ToString()
                        Txt_Incval.Text = Wincer_odbcReader.Item(6).ToString()
                        Txt_VchType.Text = Wincer_odbcReader.Item(7).ToString()
                        Txt_Taskdate.Text = Wincer_odbcReader.Item(8).ToString()
                        Txt_StartDate.Text = Wincer_odbcReader.Item(9).ToString()
                        Txt_EndDate.Text = Wincer_odbcReader.Item(10).ToString()
                        ' Column 11, TCT_Temp_ID, is selected but never displayed.
                        Cbo_CompanyNo.SelectedItem = Wincer_odbcReader.Item(12).ToString()
                        Txt_TemplateName.Text = Wincer_odbcReader.Item(13).ToString()
                    End While
                    Wincer_odbcReader.Close()
                End Using
                Wincer_odbcconn.Close()
            Catch ex As Exception

            End Try
        End If
        Try
            ' Each capture has its own Try, so one failing capture cannot stop the later ones.
            Del_FunctionName = Trim(Txt_FunctionName.Text)
        Catch ex As Exception
        End Try
        Try
            ' If no item matched the stored company, SelectedItem is Nothing. The ToString call
            ' then throws, and Del_CompanyName keeps its earlier value.
            Del_CompanyName = Cbo_CompanyName.SelectedItem.ToString
        Catch ex As Exception
        End Try
        Try
            'Delete Options
            Del_SelectOption = Trim(RTxt_QuerySOAP.Text)
        Catch ex As Exception
        End Try
        Try
            ' The company name is published as the table name for the later update.
            SavedTemplate_UpdateTblName = Del_CompanyName
        Catch ex As Exception
        End Try
        Try
            SavedTemplate_UpdateFuncName = Del_FunctionName
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Btn_Modify_Click(sender As Object, e As EventArgs) Handles Btn_Modify.Click
        ' The status is set before anything else, so it is "True" even when no sheet or form below
        ' can be found.
        SavedTemplate_UpdateStatus = "True"
        Dim SelectedComp As String = Nothing
        Dim SelectedFun As String = Nothing

        Try
            ' The company's sheet must be named exactly as the selected company. If it is missing,
            ' the rest of this Try is skipped: the template sheet is not looked for, the file path
            ' and sheet are not recorded, and screen updating stays on. The form dispatch below
            ' still runs.
            SelectedComp = Cbo_CompanyName.SelectedItem.ToString()
            Globals.ThisAddIn.Application.Sheets.Item(SelectedComp).Select()
            Select_Sheet_based_on_Templates()
            ' Screen updating is switched off only after the target sheet is active.
            Globals.ThisAddIn.Application.ScreenUpdating = False
        Catch ex As Exception
        End Try
        Try
            SelectedFun = Trim(Txt_FunctionName.Text)
            ' The trimmed function name picks the report form to open. Most branches show the form
            ' modally, so this line waits until that form is closed.
            If SelectedFun = "General Info" Then
                Dim form1 As Form = New Frm_GeneralInfo()
                form1.ShowDialog()
            ElseIf SelectedFun = "Master Info" Then
                Dim form2 As Form = New Frm_MasterInfo()
                form2.ShowDialog()
            ElseIf SelectedFun = "Queries" Then
                Dim form7 As Form = New Frm_Queries()
                form7.ShowDialog()
            ElseIf SelectedFun = "Transactions" Then
                Dim form13 As Form = New DayBook_Ledger()
                form13.ShowDialog()
            ElseIf SelectedFun = "Bill-wise Transactions" Then
                Dim form22 As Form = New Frm_BillWiseTrans()
                form22.ShowDialog()
            ElseIf SelectedFun = "Ledger Vouchers" Then
                Dim form28 As Form = New Frm_LedgerVoucherFinal()
                form28.ShowDialog()
            ElseIf SelectedFun = "Cash Transactions" Then
                Dim form31 As Form = New Frm_CashBookCol()
                form31.ShowDialog()
            ElseIf SelectedFun = "Bank Transactions" Then
                Dim form33 As Form = New Frm_BankBook()
                form33.ShowDialog()
            ElseIf SelectedFun = "Cash And Bank Transactions" Then
                Dim form35 As Form = New Frm_CashBankTransation()
                form35.ShowDialog()
            ElseIf SelectedFun = "Bank Group Summary" Then
                Dim form39 As Form = New Frm_BankSummary()
                form39.ShowDialog()
            ElseIf SelectedFun = "Closing" Then
                Dim form41 As Form = New Frm_TallyTrialBalance()
                form41.ShowDialog()
            ElseIf SelectedFun = "Group Wise" Then
                ' "Group Wise", "Ledger Wise" and "Ledgers & Groups" call Load_Records directly
                ' and never show a dialog.
                Dim form43 As Frm_TrialOpTrans = New Frm_TrialOpTrans()
                form43.TransType = "Group"
                form43.Load_Records()
            ElseIf SelectedFun = "Ledger Wise" Then
                Dim form43 As Frm_TrialOpTrans = New Frm_TrialOpTrans()
                form43.TransType = "Ledger"
                form43.Load_Records()
            ElseIf SelectedFun = "Ledgers & Groups" Then
                Dim form44 As Frm_Tally_TBReport = New Frm_Tally_TBReport()
                form44.Load_Records()
            ElseIf SelectedFun = "Ledgers with Groups" Then
                Dim form46 As Form = New Frm_TranwithOption()
                form46.ShowDialog()
            ElseIf SelectedFun = "Period-wise" Then
                Dim form57 As Form = New Frm_TrialBalGroupItemwise()
                form57.ShowDialog()
            ElseIf SelectedFun = "For Multiple Companies" Then
                Dim form58 As Form = New Frm_MultipleCompanyTB()
                form58.ShowDialog()
            ElseIf SelectedFun = "List of Ledgers" Then
                Dim form60 As Form = New Frm_Ledgers()
                form60.ShowDialog()
            ElseIf SelectedFun = "Voucher Types" Then
                Dim form62 As Form = New Frm_VoucherType()
                form62.ShowDialog()
            ElseIf SelectedFun = "Ledger Groups" Then
                Dim form64 As Form = New Frm_VoucherGroup()
                form64.ShowDialog()
            ElseIf SelectedFun = "Group Config" Then
                Dim form66 As Form = New Frm_GroupConfig()
                form66.ShowDialog()
            ElseIf SelectedFun = "Expense Ledgers" Then
                Dim form68 As Form = New Frm_ExpenseLedgers()
                form68.ShowDialog()
            ElseIf SelectedFun = "Specific Expense Ledgers" Then
                Dim form70 As Form = New Frm_Specific_Expense_Ledgers()
                form70.ShowDialog()
            ElseIf SelectedFun = "Specific Ledgers" Then
                Dim form72 As Form = New Frm_SpecificLedgers()
                form72.ShowDialog()
            ElseIf SelectedFun = "GST Related Ledgers" Then
                Dim form74 As Form = New Frm_GSTRelatedLedgers()
                form74.ShowDialog()
            ElseIf SelectedFun = "Inventory Transaction" Then
                Dim form76 As Form = New Frm_ExportInventoriesVouchersFromTally()
                form76.ShowDialog()
            ElseIf SelectedFun = "Stock Summary" Then
                Dim form78 As Form = New Frm_StockSummaryItemwiseGroup()
                form78.ShowDialog()
            ElseIf SelectedFun = "Godowns" Then
            ElseIf SelectedFun = "Item Configuration" Then
            ElseIf SelectedFun = "Inventory Balances" Then
            ElseIf SelectedFun = "Category Analysis" Then
            ElseIf SelectedFun = "Group Summary" Then
            ElseIf SelectedFun = "Stock Item List" Then
            ElseIf SelectedFun = "Transactions" Then
                Dim form88 As Form = New Frm_CostCentre()
                form88.ShowDialog()
            ElseIf SelectedFun = "Cost Centre" Then
            ElseIf SelectedFun = "Ledger Cost" Then
            ElseIf SelectedFun = "Category Summary" Then
            ElseIf SelectedFun = "Category" Then
            ElseIf SelectedFun = "Transactions" Then
                Dim form87_1 As Form = New Frm_PayRoll_Transactions()
                form87_1.ShowDialog()
            ElseIf SelectedFun = "Salary" Then
            ElseIf SelectedFun = "List" Then
            ElseIf SelectedFun = "Prof. Tax" Then
            ElseIf SelectedFun = "IT Classification" Then
            ElseIf SelectedFun = "TDS Rates" Then
            ElseIf SelectedFun = "Sales-Vouchers" Then
                Dim form90 As Form = New Frm_SalesReg_Basic()
                form90.ShowDialog()
            ElseIf SelectedFun = "Sales-Extract" Then
                Dim form92 As Form = New Frm_SalesRegType2()
                form92.ShowDialog()
            ElseIf SelectedFun = "Sales-Columnar" Then
                Dim form94 As Form = New Frm_SalesRegisters_Columnar()
                form94.ShowDialog()
            ElseIf SelectedFun = "Purchase-Vouchers" Then
                Dim form96 As Form = New Frm_PurcReg_Basic()
                form96.ShowDialog()
            ElseIf SelectedFun = "Purchase-Extract" Then
                Dim form98 As Form = New Frm_PurchaseRegType2()
                form98.ShowDialog()
            ElseIf SelectedFun = "Purchase-Columnar" Then
                Dim form100 As Form = New Frm_PurchaseRegisters_Columnar()
                form100.ShowDialog()
            ElseIf SelectedFun = "Journal-Vouchers" Then
                Dim form102 As Form = New Frm_JournalReg_Basic()
                form102.ShowDialog()
            ElseIf SelectedFun = "Journal-Extract" Then
                Dim form104 As Form = New Frm_JournalType1()
                form104.ShowDialog()
            ElseIf SelectedFun = "Ledger Scrutiny" Then
                Dim form106 As Form = New Frm_Assurance_MasterInfo()
                form106.ShowDialog()
            ElseIf SelectedFun = "Exceptions" Then
                Dim form108 As Form = New Frm_Assurance_VerifyTrans()
                form108.ShowDialog()
            ElseIf SelectedFun = "Ratios" Then
                Dim form112 As Form = New Frm_RatioAnalysis()
                form112.ShowDialog()
            ElseIf SelectedFun = "Statistics - All" Then
                Dim form114 As Form = New Frm_Statistics()
                form114.ShowDialog()
            ElseIf SelectedFun = "Statistics - User" Then
                Dim form116 As Form = New Frm_UserStatistics()
                form116.ShowDialog()
            ElseIf SelectedFun = "Relative Size Factor" Then
                Dim form118 As Form = New Frm_TCAATRSF()
                form118.ShowDialog()
            ElseIf SelectedFun = "Repeated Transactions" Then
                Dim form120 As Form = New Frm_RepeatedTrans()
                form120.ShowDialog()
            End If
        Catch ex As Exception
        End Try
        ' This form closes whether a branch matched, matched an empty branch or threw an
        ' exception.
        Me.Close()
    End Sub
    ''' <summary>
    ''' With the company's sheet selected, selects the sheet holding this template's results when
    ''' the workbook has one (named after the saved template or its function) and records the
    ''' workbook and sheet that the re-saved template replaces.
    ''' </summary>
    Private Sub Select_Sheet_based_on_Templates()
        ' The saved template name is tried before the function name. For example, with template
        ' "Q1" and function "Ratios", a sheet named "Q1" wins over one named "Ratios".
        For Each ShtName As String In {Trim(Txt_TemplateName.Text), Trim(Txt_FunctionName.Text)}
            ' A blank name is skipped, so Sheets.Item is never asked for "".
            If ShtName = "" Then Continue For
            Try
                ' Sheets.Item throws when no sheet has this name. The exception is swallowed and
                ' the next candidate is tried.
                Globals.ThisAddIn.Application.Sheets.Item(ShtName).Select()
                Exit For
            Catch ex As Exception
            End Try
        Next
        ' If neither sheet exists, the company sheet that the caller selected is still active, so
        ' that sheet's name is the one recorded as the results sheet.
        SavedTemplate_UpdateFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
        SavedTemplate_UpdateResults = Globals.ThisAddIn.Application.ActiveSheet.Name
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
    End Sub
    Private Sub Btn_Edit_Click(sender As Object, e As EventArgs) Handles Btn_Edit.Click
        ' Only the company combo box becomes editable. All other fields, including the company
        ' number, stay read-only.
        Control_Enabled()
    End Sub
    Private Sub Control_Enabled()
        Cbo_CompanyName.Enabled = True
    End Sub
    ''' <summary>
    ''' Called at the start of Load and of every navigation, so any editing allowed by Edit is
    ''' undone whenever a new row is shown.
    ''' </summary>
    Private Sub Control_Disabled()
        Txt_FunctionName.Enabled = False
        Cbo_CompanyName.Enabled = False
        RTxt_QuerySOAP.Enabled = False
        Txt_Condition.Enabled = False
        Txt_CheckOption.Enabled = False
        Txt_MonthWise.Enabled = False
        Txt_Incval.Enabled = False
        Txt_VchType.Enabled = False
        Txt_Taskdate.Enabled = False
        Txt_StartDate.Enabled = False
        Txt_EndDate.Enabled = False
        Cbo_CompanyNo.Enabled = False
        Txt_TemplateName.Enabled = False
    End Sub
    ''' <summary>
    ''' Shared by Next and Previous. It re-reads the row for Modify_SavedTemplateName and
    ''' SelectedFuncName into the fields.
    ''' </summary>
    Private Sub Next_Button_ClickEvent()
        ' Same read as Load, except the company lists are not reloaded, since the combo boxes keep
        ' their items from Load.
        Control_Disabled()
        If Modify_SavedTemplateName = "--Please select Saved Templates--" Then
        Else
            Try
                Dim Wincer_odbcconn As New OleDbConnection
                Wincer_odbcconn.ConnectionString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=C:\ProgramData\WINCER\T_CAAT\Wincer.mdb;Jet OLEDB:Database Password=;"
                Wincer_odbcconn.Open()
                Dim resString As String = Nothing
                Dim TemplateName As String
                TemplateName = Modify_SavedTemplateName
                Dim Wincer_cmd As OleDbCommand = Nothing
                Dim Wincer_da As OleDbDataAdapter = Nothing
                Dim Wincer_ds As New DataSet()
                ' Filtering on the function name as well picks the single function within the
                ' template that Next or Previous chose.
                resString = "Select [Function_Name],[CompanyName],[Query_SOAP_Req],[Cond],[CheckOptions],[MonthWise],[IncrVal],[VchType],[Task_Date],[StartDate],[EndDate],[TCT_Temp_ID],[CompanyNumber],[SavedTemplateName] From [TC_Auto_SaveTemplate] Where [SavedTemplateName] = ? And [Function_Name] = ?"
                Dim Wincer_odbcReader As OleDbDataReader
                Using Wincer_SelectCmd As New OleDbCommand(resString)
                    Wincer_SelectCmd.Connection = Wincer_odbcconn
                    Wincer_SelectCmd.Parameters.AddWithValue("@SavedTemplateName", If(Modify_SavedTemplateName, String.Empty))
                    ' OLE DB binds ? placeholders by position, not by name, so the template name
                    ' must be added before the function name.
                    Wincer_SelectCmd.Parameters.AddWithValue("@Function_Name", If(SelectedFuncName, String.Empty))
                    Wincer_odbcReader = Wincer_SelectCmd.ExecuteReader
                    While Wincer_odbcReader.Read = True
                        Txt_FunctionName.Text = Wincer_odbcReader.Item(0).ToString()
                        Cbo_CompanyName.SelectedItem = Wincer_odbcReader.Item(1).ToString()
                        RTxt_QuerySOAP.Text = Wincer_odbcReader.Item(2).ToString()
                        Txt_Condition.Text = Wincer_odbcReader.Item(3).ToString()
                        Txt_CheckOption.Text = Wincer_odbcReader.Item(4).ToString()
                        Txt_MonthWise.Text = Wincer_odbcReader.Item(5).ToString()
                        Txt_Incval.Text = Wincer_odbcReader.Item(6).ToString()
                        Txt_VchType.Text = Wincer_odbcReader.Item(7).ToString()
                        Txt_Taskdate.Text = Wincer_odbcReader.Item(8).ToString()
                        Txt_StartDate.Text = Wincer_odbcReader.Item(9).ToString()
                        Txt_EndDate.Text = Wincer_odbcReader.Item(10).ToString()
                        Cbo_CompanyNo.SelectedItem = Wincer_odbcReader.Item(12).ToString()
                        Txt_TemplateName.Text = Wincer_odbcReader.Item(13).ToString()
                    End While
                    Wincer_odbcReader.Close()
                End Using
                Wincer_odbcconn.Close()
            Catch ex As Exception
            End Try
        End If
        Try
            ' As in Load, an unmatched company leaves SelectedItem Nothing, and Del_CompanyName
            ' keeps the previous company.
            Del_CompanyName = Cbo_CompanyName.SelectedItem.ToString
        Catch ex As Exception
        End Try
        ' Unlike Load, the query text is not recaptured, so Del_SelectOption keeps the value from
        ' the first load.
        Del_FunctionName = Trim(Txt_FunctionName.Text)
        Try
            SavedTemplate_UpdateTblName = Del_CompanyName
            SavedTemplate_UpdateFuncName = Del_FunctionName
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The function name that Next or Previous picked. Next_Button_ClickEvent reads it as its
    ''' second query parameter.
    ''' </summary>
    Dim SelectedFuncName As String = Nothing
    Dim Ary_ExistingFuncName As New ArrayList
    Dim Grp_SelectedFunctionName As String = Nothing
    Dim Ary_NextButtonDisable As New ArrayList
    ''' <summary>
    ''' These indexes are fields, so each keeps its value from an earlier click when the current
    ''' function name matches no list entry.
    ''' </summary>
    Dim Next_Org_Index As Integer
    Dim Prev_Org_Index As Integer
    Private Sub Btn_Next_Click(sender As Object, e As EventArgs) Handles Btn_Next.Click
        Dim SavedFnCnt = Ary_SavedTemplateFuncName.Count
        ' The loop does not stop at the first match, so with duplicate names the last position
        ' wins. The comparison uses the untrimmed text and is case-sensitive.
        For i = 0 To Ary_SavedTemplateFuncName.Count - 1
            Dim FunctionNm = Ary_SavedTemplateFuncName.Item(i).ToString
            If FunctionNm = Txt_FunctionName.Text Then
                Next_Org_Index = i
            End If
        Next
        Try
            ' Example: with the list {"Ledgers","Ratios","Closing"} and "Ratios" shown, the index
            ' is 1, so "Closing" is picked. With "Closing" shown, Item(3) is out of range, the
            ' exception reports that there is no next record, and nothing is reloaded.
            SelectedFuncName = Ary_SavedTemplateFuncName.Item(Next_Org_Index + 1)
        Catch ex As Exception
            MessageBox.Show("No next record available", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Next_Button_ClickEvent()
    End Sub
    Private Sub Btn_Previous_Click(sender As Object, e As EventArgs) Handles Btn_Previous.Click
        ' Same lookup as Next, including last-match-wins for duplicates, but it stores the
        ' position in Prev_Org_Index.
        For i = 0 To Ary_SavedTemplateFuncName.Count - 1
            Dim FunctionNm = Ary_SavedTemplateFuncName.Item(i).ToString
            If FunctionNm = Txt_FunctionName.Text Then
                Prev_Org_Index = i
            End If
        Next
        Try
            ' Example: with "Ratios" at index 1, Item(0) picks "Ledgers". At index 0, Item(-1)
            ' throws, which shows the no-previous message and leaves the fields unchanged.
            SelectedFuncName = Ary_SavedTemplateFuncName.Item(Prev_Org_Index - 1)
        Catch ex As Exception
            MessageBox.Show("No previous record available", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Next_Button_ClickEvent()
    End Sub
End Class
