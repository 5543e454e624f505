' Saves a company's salary-data conversion settings to a local Access database and keeps the grid
' of cost category and cost centre pairs that feeds those settings. The save handler checks the
' required selections in a fixed order and stops at the first one that is missing. It then reads
' each combo box and checked list into a string, joining multiple selections with "*", and
' replaces the company's row in SalariesConfiguration inside one transaction. The add, remove and
' clear handlers keep the grid and the two checked lists in step by rebuilding the lists from
' lstNumChars after each change. The two radio handlers show the group box for the cost-centre
' mode that the save handler reads.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO
Imports Microsoft.Office.Interop
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports PRISAREX
Imports WinForms = System.Windows.Forms

Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    '*******************************************************
    Private Sub btn_saveConfiguration_Click(sender As Object, e As EventArgs) Handles btn_saveConfiguration.Click

        ' Any exception not caught by an inner block ends up here and is shown, including a
        ' failure to open the database.
        Try

            ' The import path is required only when the bank-statement option is selected, so in
            ' any other mode an empty path passes.
            If rb_ImportBankStatement.Checked = True Then
                If txt_BrowsePath.Text = "" Then
                    MessageBox.Show("Please import the file to convert the data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            If txt_CompanyName.Text = "" Then
                MessageBox.Show("Please enter the company name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' The placeholder item "----Select the column----" counts the same as having nothing
            ' selected, and the same test is used for every required column combo below.
            If cb_SelectDate.SelectedItem = Nothing Or cb_SelectDate.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the date column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' A checked item whose text contains "total", in any letter case, is allowed only as
            ' the sole selection. For example, checking "Total Earnings" together with "Basic"
            ' shows the message and stops, while "Total Earnings" alone passes.
            If chkl_SelectEarnings.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select the column for earning entries.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                For OAAU As Integer = 0 To chkl_SelectEarnings.CheckedItems.Count - 1
                    If LCase(chkl_SelectEarnings.CheckedItems(OAAU).ToString).Contains(LCase("Total")) Then
                        If chkl_SelectEarnings.CheckedItems.Count > 1 Then
                            MessageBox.Show("The total earnings has been seleted.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                Next
            End If

            ' Deductions follow the same rule as earnings: at least one checked item, and a
            ' "total" item only when it is the only one checked.
            If chkl_SelectDeductions.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select the column for deduction entries.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            Else
                For OAAU As Integer = 0 To chkl_SelectDeductions.CheckedItems.Count - 1
                    If LCase(chkl_SelectDeductions.CheckedItems(OAAU).ToString).Contains(LCase("Total")) Then
                        If chkl_SelectDeductions.CheckedItems.Count > 1 Then
                            MessageBox.Show("The total deductions has been seleted.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Sub
                        End If
                    End If
                Next
            End If

            If cb_SalaryPayable.SelectedItem = Nothing Or cb_SalaryPayable.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the Salary Payable column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Cost-centre checks run only while tab_selCC is still among the tab pages. Column
            ' mode needs at least one grid row, and header mode needs at least one checked header.
            ' If neither radio button is checked, neither check runs.
            If TabControl1.TabPages.Contains(tab_selCC) Then
                If rb_ColumnAsCC.Checked = True Then
                    If dgv_CostCategoryCentres.Rows.Count = 0 Then
                        MessageBox.Show("Please select cost categories and their correspoding cost centres.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                ElseIf rb_HeaderAsCC.Checked = True Then
                    If chkl_CostCentresHeaders.CheckedItems.Count = 0 Then
                        MessageBox.Show("Please select cost centres.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If
            End If

            ' Missing bill-wise columns are flagged with ErrorProvider1 next to the combo instead
            ' of a message box. Only the first missing one is flagged on each click.
            If chk_BillWiseDetails.Checked = True Then
                If cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BillType, "Select the Bill Type column name.")
                    Exit Sub
                End If

                If cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_RefName, "Select the Bill Ref Name column name.")
                    Exit Sub
                End If

                If cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BWDebit, "Select the Bill Wise Debit column name.")
                    Exit Sub
                End If

                If cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BWCredit, "Select the Bill Wise Credit column name.")
                    Exit Sub
                End If

                If cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CreditPeriod, "Select the Credit Period column name.")
                    Exit Sub
                End If
            End If

            ' Each field starts as Nothing. Any field still Nothing at insert time is written as
            ' an empty string.
            Dim CompanyName As String = Nothing
            Dim VchDate As String = Nothing
            Dim Narration As String = Nothing
            Dim EarningOPtion As String = Nothing
            Dim Earnings As String = Nothing
            Dim Deductions As String = Nothing
            Dim SalaryPayable As String = Nothing
            Dim CCCatType As String = Nothing
            Dim CostCentreListType As String = Nothing

            Dim LstCostCentre As String = Nothing
            Dim LstCostCat As String = Nothing
            Dim LstCostCentreCol As String = Nothing

            Dim TransType As String = Nothing
            Dim PartyName As String = Nothing
            Dim BuyerName As String = Nothing
            Dim DueDate As String = Nothing
            Dim RefNo As String = Nothing
            Dim EnteredBy As String = Nothing
            Dim GSTIN As String = Nothing
            Dim GSTRegType As String = Nothing
            Dim PANIT As String = Nothing
            Dim VatTin As String = Nothing
            Dim CstNo As String = Nothing
            Dim Address1 As String = Nothing
            Dim Country As String = Nothing
            Dim StateName As String = Nothing
            Dim PlaceOfSupply As String = Nothing
            Dim BillWiseType As String = Nothing
            Dim BillWiseRefname As String = Nothing
            Dim CreditPeriod As String = Nothing
            Dim BillwiseDebit As String = Nothing
            Dim BillWiseCredit As String = Nothing

            CompanyName = Nothing
            VchDate = Nothing
            Narration = Nothing
            EarningOPtion = Nothing
            Earnings = Nothing
            Deductions = Nothing
            SalaryPayable = Nothing
            CCCatType = Nothing
            CostCentreListType = Nothing

            LstCostCentre = Nothing
            LstCostCat = Nothing
            LstCostCentreCol = Nothing

            TransType = Nothing
            PartyName = Nothing
            BuyerName = Nothing
            DueDate = Nothing
            RefNo = Nothing
            EnteredBy = Nothing
            GSTIN = Nothing
            GSTRegType = Nothing
            PANIT = Nothing
            VatTin = Nothing
            CstNo = Nothing
            Address1 = Nothing
            Country = Nothing
            StateName = Nothing
            PlaceOfSupply = Nothing
            BillWiseType = Nothing
            BillWiseRefname = Nothing
            CreditPeriod = Nothing
            BillwiseDebit = Nothing
            BillWiseCredit = Nothing

            CompanyName = txt_CompanyName.Text
            ' This reads the selection directly because the date check above has already stopped
            ' the save when nothing is selected.
            VchDate = cb_SelectDate.SelectedItem.ToString()

            ' Narration is optional. With no employee-name selection, ToString throws, the empty
            ' Catch swallows it, and Narration stays Nothing.
            Try
                Narration = cb_employeeName.SelectedItem.ToString
            Catch ex As Exception
            End Try

            ' "Single" is stored only when rb_SingleEarning is checked. Every other state,
            ' including neither button checked, stores "Multiple".
            If rb_SingleEarning.Checked = True Then
                EarningOPtion = "Single"
            Else
                EarningOPtion = "Multiple"
            End If

            Try
                For kc1 As Integer = 0 To chkl_SelectEarnings.CheckedItems.Count - 1
                    ' Each item is prefixed with "*" and the leading "*" is trimmed afterwards.
                    ' For example, "Basic" and "HRA" build "*Basic*HRA", which becomes
                    ' "Basic*HRA".
                    Earnings = Earnings + "*" + chkl_SelectEarnings.CheckedItems(kc1).ToString
                Next
                Earnings = Earnings.TrimStart("*")
            Catch ex As Exception

            End Try

            Try
                For kc1 As Integer = 0 To chkl_SelectDeductions.CheckedItems.Count - 1
                    Deductions = Deductions + "*" + chkl_SelectDeductions.CheckedItems(kc1).ToString
                Next
                Deductions = Deductions.TrimStart("*")
            Catch ex As Exception

            End Try
            ' This reads the selection directly because the Salary Payable check above has already
            ' required one.
            SalaryPayable = cb_SalaryPayable.SelectedItem.ToString

            ' This value is saved in the CreateVoucherAsPer column.
            If rb_LedgerNames.Checked = True Then
                CCCatType = "Ledger"
            Else
                CCCatType = "Total"
            End If

            ' Header mode fills only ListOfCostCentres. Column mode fills the two grid lists
            ' instead. Whichever lists are not filled stay Nothing and are saved as empty strings.
            If rb_HeaderAsCC.Checked = True Then
                CostCentreListType = "Header"

                Try
                    For kc1 As Integer = 0 To chkl_CostCentresHeaders.CheckedItems.Count - 1
                        LstCostCentre = LstCostCentre + "*" + chkl_CostCentresHeaders.CheckedItems(kc1).ToString
                    Next
                    LstCostCentre = LstCostCentre.TrimStart("*")
                Catch ex As Exception

                End Try
            Else
                CostCentreListType = "Column"
                Try
                    ' The categories and centres saved here come from the grid rows, one pair per
                    ' row, in the same order in both lists.
                    For Each row As DataGridViewRow In dgv_CostCategoryCentres.Rows
                        ' A cell with no value makes ToString throw. The Catch then ends the loop,
                        ' keeps whatever was built so far and skips the TrimStart call.
                        LstCostCat = LstCostCat + "*" + row.Cells("Col_CostCategory").Value.ToString
                    Next
                    LstCostCat = LstCostCat.TrimStart("*")
                Catch ex As Exception

                End Try

                Try
                    For Each row As DataGridViewRow In dgv_CostCategoryCentres.Rows
                        LstCostCentreCol = LstCostCentreCol + "*" + row.Cells("ColCostCentre").Value.ToString
                    Next
                    LstCostCentreCol = LstCostCentreCol.TrimStart("*")
                Catch ex As Exception

                End Try
            End If

            ' Each optional column is read in its own Try, so a missing selection leaves only that
            ' one field as Nothing and the others are still read.
            Try
                TransType = cb_TransType.SelectedItem.ToString()
            Catch ex As Exception

            End Try
            Try
                PartyName = cb_PartyName.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                BuyerName = cb_BuyerName.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                DueDate = cb_BillDueDate.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                RefNo = cb_SalesRefNo.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                EnteredBy = cb_EnteredBy.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                GSTIN = cb_GSTIN.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                GSTRegType = cb_GSTRegType.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                PANIT = cb_Pan.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                VatTin = cb_VatTinNo.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                CstNo = cb_CSTNo.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                Address1 = cb_Address1.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                Country = cb_Country.SelectedItem.ToString()
            Catch ex As Exception

            End Try
            Try
                StateName = cb_StateName.SelectedItem.ToString()
            Catch ex As Exception

            End Try
            Try
                PlaceOfSupply = cb_PlaceOfSupply.SelectedItem.ToString()
            Catch ex As Exception

            End Try
            Try
                BillWiseType = cb_BillType.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                BillWiseRefname = cb_RefName.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                CreditPeriod = cb_CreditPeriod.SelectedItem.ToString()
            Catch ex As Exception

            End Try
            Try
                BillwiseDebit = cb_BWDebit.SelectedItem.ToString()
            Catch ex As Exception

            End Try
            Try
                BillWiseCredit = cb_BWCredit.SelectedItem.ToString()
            Catch ex As Exception

            End Try
            'OPEN DATABASE
            pfFolderPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
            ' The database file is E2TDB.mdb in the PRISAREX\T_CAAT folder under the common
            ' application data directory. pfFolderPath is assigned just before this line.
            Dim path12 As String = pfFolderPath + "\PRISAREX\T_CAAT"

            Dim cat1 = New ADOX.Catalog()
            ' The ACE OLE DB 12.0 provider opens the .mdb file, so that provider must be installed
            ' on the machine.
            Dim cnString1 As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & path12 & "\E2TDB.mdb;Jet OLEDB:Database Password=;"
            Dim cn1 As OleDbConnection = New OleDbConnection(cnString1)

            ' If Open fails, no transaction exists yet and the outer Catch shows the error.
            cn1.Open()
            Dim tx1 As OleDbTransaction = cn1.BeginTransaction()

            ' Deleting and then inserting keeps one configuration row per company name. The two
            ' statements are in a transaction, so if the insert fails, the delete is rolled back
            ' and the company keeps its saved row.
            Try 'Delete Existing data
                ' OLE DB binds "?" parameters by position, not by name. A failed delete is
                ' swallowed by the empty Catch, and the insert still runs in the same transaction.
                Dim deleteQuery1 = "Delete from [SalariesConfiguration] where CompanyName = ?"
                Dim deleteCommand1 = New OleDbCommand(deleteQuery1, cn1, tx1)
                deleteCommand1.Parameters.AddWithValue("?", If(CompanyName, ""))
                deleteCommand1.ExecuteNonQuery()
                deleteCommand1.Cancel()
            Catch
            End Try

            Try
                Try

                    ' Several columns are named differently from their variables: CCCatType goes
                    ' to CreateVoucherAsPer, CostCentreListType to CostCentreOPtion, DueDate to
                    ' BillDueDate, RefNo to InvoiceNo and PANIT to Pan.
                    Dim query1 = ("Insert Into [SalariesConfiguration] (CompanyName,VchDate,Narration,EarningOption,ListOfEarnings,ListOfDeductions,SalaryPayable,CreateVoucherAsPer,CostCentreOPtion,ListOfCostCentres,ListOfCostCategoriesCol,ListOfCostCentresCol, TransType,PartyName,BuyerName,BillDueDate,InvoiceNo,EnteredBy,GSTIN,GSTRegType,Pan,VatTinNo,CSTNo,Address1,Country,StateName,PlaceOfSupply,BillType,BillRefName,CreditPeriod,BWDebit,BWCredit )" &
                                "Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")
                    Dim command1 = New OleDbCommand(query1, cn1, tx1)
                    ' The array order must match the 32-column list above exactly, because each
                    ' "?" takes the next value added. Reordering either list would put values in
                    ' the wrong columns.
                    Dim values As String() = {CompanyName, VchDate, Narration, EarningOPtion, Earnings, Deductions, SalaryPayable, CCCatType, CostCentreListType, LstCostCentre, LstCostCat, LstCostCentreCol, TransType, PartyName, BuyerName, DueDate, RefNo, EnteredBy, GSTIN, GSTRegType, PANIT, VatTin, CstNo, Address1, Country, StateName, PlaceOfSupply, BillWiseType, BillWiseRefname, CreditPeriod, BillwiseDebit, BillWiseCredit}
                    For Each value As String In values
                        ' Nothing is turned into an empty string here, so every unselected
                        ' optional column is stored as "".
                        command1.Parameters.AddWithValue("?", If(value, ""))
                    Next
                    command1.ExecuteNonQuery()
                    command1.Cancel()
                    ' The commit comes only after the insert succeeds, and the success message is
                    ' shown only after the commit.
                    tx1.Commit()
                    MessageBox.Show("Configuration has been saved.")
                Catch ex As Exception

                    MessageBox.Show("Could not save configuration. Please check selected fields.")
                    ' Rolling back also undoes the delete, so the company's previously saved row
                    ' is kept.
                    tx1.Rollback()

                End Try

            Finally
                ' The connection is closed on every path once it has opened, whether the insert
                ' was committed or rolled back.
                cn1.Close()

            End Try

        Catch ex As Exception
            ' This catches failures outside the inner blocks, such as opening the connection or
            ' beginning the transaction, and adds the exception text to the message.
            MessageBox.Show("Could not save configuration. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Pairs the first checked cost category with every checked cost centre, adding one grid row
    ''' per centre. For example, category "Dept" with centres "A" and "B" adds the rows (Dept, A)
    ''' and (Dept, B). If no centre is checked, no row is added, but the lists below are still
    ''' rebuilt.
    ''' </summary>
    Private Sub btn_Add_Click(sender As Object, e As EventArgs) Handles btn_Add.Click
        Try
            If chkl_CostCategory.CheckedItems.Count = 0 Then
                MessageBox.Show("Please select the cost category.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim CostCategory As String = Nothing
            Dim Costcentre As String = Nothing
            ' Only the first checked category is used, and any other checked categories are
            ' ignored.
            CostCategory = chkl_CostCategory.CheckedItems.Item(0).ToString
            For kc As Integer = 0 To chkl_CostCentre.CheckedItems.Count - 1
                Costcentre = chkl_CostCentre.CheckedItems.Item(kc).ToString
                dgv_CostCategoryCentres.Rows.Add(CostCategory, Costcentre)
            Next

            'Remove selected cost centre and category
            Try
                ' UnSelectAll is called before the Items.Clear call that empties the list.
                UnSelectAll(chkl_CostCategory)
                chkl_CostCategory.Items.Clear()
                Dim CostCat As New List(Of Object)
                ' The values are collected from all grid rows, including rows added earlier, so
                ' the lists are rebuilt from the whole grid and not only from this click.
                CostCat = CType(dgv_CostCategoryCentres.Rows, IEnumerable).Cast(Of DataGridViewRow)() _
                    .Select(Function(row) row.Cells("Col_CostCategory").Value).ToList()

                UnSelectAll(chkl_CostCentre)
                chkl_CostCentre.Items.Clear()
                Dim CostCentreList As New List(Of Object)
                CostCentreList = CType(dgv_CostCategoryCentres.Rows, IEnumerable).Cast(Of DataGridViewRow)() _
                    .Select(Function(row) row.Cells("ColCostCentre").Value).ToList()

                ' An lstNumChars item goes back into the category list only if its text appears in
                ' neither grid column. This means a value used as a category or as a centre cannot
                ' be picked again on either side.
                For kv = 0 To lstNumChars.Count - 1
                    If Not CostCat.Contains(lstNumChars(kv).ToString) And Not CostCentreList.Contains(lstNumChars(kv).ToString) Then
                        chkl_CostCategory.Items.Add(lstNumChars(kv))
                    End If
                Next

                ' The centre list is rebuilt with the same test, so both lists end up holding the
                ' same items in lstNumChars order.
                For kp = 0 To lstNumChars.Count - 1
                    If Not CostCentreList.Contains(lstNumChars(kp).ToString) And Not CostCat.Contains(lstNumChars(kp).ToString) Then
                        chkl_CostCentre.Items.Add(lstNumChars(kp))
                    End If
                Next
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Empties the grid and refills both lists with the string form of every lstNumChars item, so
    ''' all values can be picked again.
    ''' </summary>
    Private Sub btn_Clear_Click(sender As Object, e As EventArgs) Handles btn_Clear.Click
        Try
            dgv_CostCategoryCentres.Rows.Clear()
            chkl_CostCategory.Items.Clear()
            chkl_CostCentre.Items.Clear()
            For k = 0 To lstNumChars.Count - 1
                chkl_CostCategory.Items.Add(lstNumChars(k).ToString)
                chkl_CostCentre.Items.Add(lstNumChars(k).ToString)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With no current row, CurrentRow is Nothing, and the outer empty Catch ends the handler
    ''' without changing anything.
    ''' </summary>
    Private Sub btn_remove_Click(sender As Object, e As EventArgs) Handles btn_remove.Click
        Try
            Dim rowIndex = dgv_CostCategoryCentres.CurrentRow.Index
            dgv_CostCategoryCentres.Rows.RemoveAt(rowIndex)

            'Reload removed cost centre and category
            Try
                ' The lists are rebuilt the same way as in btn_Add_Click. The removed row's
                ' category and centre reappear unless another remaining row still uses them.
                UnSelectAll(chkl_CostCategory)
                chkl_CostCategory.Items.Clear()
                Dim CostCat As New List(Of Object)
                CostCat = CType(dgv_CostCategoryCentres.Rows, IEnumerable).Cast(Of DataGridViewRow)() _
                    .Select(Function(row) row.Cells("Col_CostCategory").Value).ToList()

                UnSelectAll(chkl_CostCentre)
                chkl_CostCentre.Items.Clear()
                Dim CostCentre As New List(Of Object)
                CostCentre = CType(dgv_CostCategoryCentres.Rows, IEnumerable).Cast(Of DataGridViewRow)() _
                    .Select(Function(row) row.Cells("ColCostCentre").Value).ToList()

                For kv = 0 To lstNumChars.Count - 1
                    If Not CostCat.Contains(lstNumChars(kv).ToString) And Not CostCentre.Contains(lstNumChars(kv).ToString) Then
                        chkl_CostCategory.Items.Add(lstNumChars(kv))
                    End If
                Next

                For kp = 0 To lstNumChars.Count - 1
                    If Not CostCentre.Contains(lstNumChars(kp).ToString) And Not CostCat.Contains(lstNumChars(kp).ToString) Then
                        chkl_CostCentre.Items.Add(lstNumChars(kp))
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when a button is cleared and when it is set, so this acts only on
    ''' the set state. GroupBox8 is shown for header mode, which matches the header branch of the
    ''' save validation.
    ''' </summary>
    Private Sub rb_HeaderAsCC_CheckedChanged(sender As Object, e As EventArgs) Handles rb_HeaderAsCC.CheckedChanged
        If rb_HeaderAsCC.Checked = True Then
            GroupBox7.Visible = False
            GroupBox8.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' GroupBox7 is shown for column mode, which matches the grid-based branch of the save
    ''' validation.
    ''' </summary>
    Private Sub rb_ColumnAsCC_CheckedChanged(sender As Object, e As EventArgs) Handles rb_ColumnAsCC.CheckedChanged
        If rb_ColumnAsCC.Checked = True Then
            GroupBox7.Visible = True
            GroupBox8.Visible = False
        End If
    End Sub
    '*********************
End Class
