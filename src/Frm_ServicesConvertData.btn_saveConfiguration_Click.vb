' Validates the column mapping chosen on the services data-conversion form and saves it as one
' configuration row per company in a local Access database. The handler first checks the required
' fields in a fixed order and stops at the first gap, reporting it by message box or by an
' ErrorProvider icon. It then reads every mapped column name into a local string, with most
' optional fields left as Nothing when not chosen. Finally it replaces any earlier row for the
' same company with a delete and an insert on one OleDb connection inside one transaction.
Imports System.Data.OleDb
Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Drawing.Drawing2D
Imports System.IO
Imports PRISAREX_Sub
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only from the Save button and returns early, writing nothing, when any required mapping
    ''' is missing; the selected column names are stored as text, not the data in those columns.
    ''' </summary>
    Private Sub btn_saveConfiguration_Click(sender As Object, e As EventArgs) Handles btn_saveConfiguration.Click
        Try
            ' A source file path is required only when the bank-statement import option is
            ' selected; other import modes skip this check.
            If rb_ImportBankStatement.Checked Then
                If txt_BrowsePath.Text = "" Then
                    MessageBox.Show("Please import the file to convert the data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            If txt_CompanyName.Text = "" Then
                MessageBox.Show("Please enter the company name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The placeholder text "----Select the column----" counts as no selection, the same as
            ' an empty selection. `Or` evaluates both comparisons, so a Nothing item is still
            ' compared with the placeholder text. A Nothing item compares as an empty string, so
            ' that comparison is False and does not throw.
            If cb_SelectJVDate.SelectedItem = Nothing Or cb_SelectJVDate.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the date column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If cb_VchNumber.SelectedItem = Nothing Or cb_VchNumber.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the voucher number column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' The typed voucher type box must be filled whichever voucher-type option is chosen;
            ' the column option gets its own extra check further down.
            If Cbo_Conect2TallyVchType.Text = Nothing Then
                MessageBox.Show("Please select the voucher type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Single mode needs one party column and one amount column; any other mode needs at
            ' least one ticked entry in the debit checklist, whose names are later joined into one
            ' string.
            If rb_SingleDebit.Checked Then
                If cb_DrPartyName.SelectedItem = Nothing Or cb_DrPartyName.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Debit party name column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If cb_DrAmt.SelectedItem = Nothing Or cb_DrAmt.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Debit Amount column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                If chkl_AdditionalDetails.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select the Debit Amount columns.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            ' Credit validation mirrors the debit rules, using the credit combo boxes or the
            ' credit checklist.
            If rb_SingleCredit.Checked Then
                If cb_CrPartyName.SelectedItem = Nothing Or cb_CrPartyName.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Credit party name column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                If cb_CrAmt.SelectedItem = Nothing Or cb_CrAmt.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Credit Amount column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                If chkl_DrOrCr.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select the Credit Amount columns.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If

            ' From here on, a missing field is flagged with an ErrorProvider icon beside the
            ' control instead of a message box, and the method still returns at the first gap.
            If chk_SelectCostCentres.Checked = True Then
                If cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Category, "Select the Cost Category column name.")
                    Exit Sub
                End If
                If cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CostCentre, "Select the Cost Centre column name.")
                    Exit Sub
                End If
                ' When the debit amount is to be used as the cost-centre debit, no separate
                ' cost-centre debit column is needed, so only the other branch checks it.
                If Chk_Dr_Amt_as_CC_DR.Checked = True Then

                Else
                    If cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_CCDebit, "Select the Cost Centre Debit column name.")
                        Exit Sub
                    End If
                End If

                If cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CCCredit, "Select the Cost Centre Credit column name.")
                    Exit Sub
                End If
                If Cbo_CC_LedgerName.SelectedItem = Nothing Or Cbo_CC_LedgerName.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(Cbo_CC_LedgerName, "Select the CC Ledger.")
                    Exit Sub
                End If
            End If

            ' Bill-wise fields are required only when bill-wise details are switched on; all five
            ' must be chosen.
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
            ' Inventory details need item, quantity, unit, rate and item ledger columns; the
            ' godown column stays optional and is read later without a check.
            If chk_InventoriesDetails.Checked = True Then
                If cb_ItemName.SelectedItem = Nothing Or cb_ItemName.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_ItemName, "Select the Item Name column name.")
                    Exit Sub
                End If
                If cb_Qty.SelectedItem = Nothing Or cb_Qty.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Qty, "Select the Quantity column name.")
                    Exit Sub
                End If
                If cb_UOM.SelectedItem = Nothing Or cb_UOM.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_UOM, "Select the UOM column name.")
                    Exit Sub
                End If
                If cb_Rate.SelectedItem = Nothing Or cb_Rate.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Rate, "Select the Rate column name.")
                    Exit Sub
                End If
                If cb_LedgerItem.SelectedItem = Nothing Or cb_LedgerItem.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_LedgerItem, "Select the Ledger for the item column name.")
                    Exit Sub
                End If

            End If

            ' Every field starts as Nothing; any that stays Nothing is written as an empty string
            ' by the insert loop below.
            Dim ComapnyName As String = Nothing
            Dim VchDate As String = Nothing
            Dim VoucherNumber As String = Nothing
            Dim VoucherType As String = Nothing
            Dim DebitDetailsOption As String = Nothing
            Dim DebitPartyName As String = Nothing
            Dim debitAmount As String = Nothing
            Dim DebitDetail As String = Nothing
            Dim CreditDetailsOption As String = Nothing
            Dim CreditPartyName As String = Nothing
            Dim CreditAmount As String = Nothing
            Dim CreditDetail As String = Nothing
            Dim TransType As String = Nothing
            Dim PartyName As String = Nothing
            Dim BuyerName As String = Nothing
            Dim BillDueDate As String = Nothing
            Dim InvoiceNo As String = Nothing
            Dim EnteredByy As String = Nothing
            Dim GSTINN As String = Nothing
            Dim GSTRegType As String = Nothing
            Dim PanN As String = Nothing
            Dim Vat_Tin_No As String = Nothing
            Dim CST_No As String = Nothing
            Dim Address As String = Nothing
            Dim CountryLed As String = Nothing
            Dim StateNam As String = Nothing
            Dim PlaceOfSupp As String = Nothing
            Dim CostCate As String = Nothing
            Dim CostCenteree As String = Nothing
            Dim CCDebit As String = Nothing
            Dim CCCredit As String = Nothing
            Dim BilTyp As String = Nothing
            Dim BilRefName As String = Nothing
            Dim CreditPeriodD As String = Nothing
            Dim BWDebit As String = Nothing
            Dim BWCredit As String = Nothing
            Dim ItemNam As String = Nothing
            Dim LedItem As String = Nothing
            Dim UOMM As String = Nothing
            Dim RateC As String = Nothing
            Dim QtyC As String = Nothing
            Dim GoD As String = Nothing
            Dim AddLedDr As String = Nothing
            Dim AddLedCr As String = Nothing

            ComapnyName = txt_CompanyName.Text
            ' These SelectedItem values cannot be Nothing here, because the checks above already
            ' returned in that case.
            VchDate = cb_SelectJVDate.SelectedItem.ToString()
            VoucherNumber = cb_VchNumber.SelectedItem.ToString()
            ' The voucher type is either a column name picked from the list or a literal type
            ' taken from the typed box. If neither option is checked, VoucherType stays Nothing
            ' and is saved as empty text.
            If RB_VoucherType_Column.Checked = True Then
                If cb_vchType.SelectedItem Is Nothing Then
                    MessageBox.Show("Please select the voucher type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                VoucherType = cb_vchType.SelectedItem.ToString
            ElseIf RB_VoucherType.Checked = True Then
                VoucherType = Cbo_Conect2TallyVchType.Text.ToString
            End If
            If rb_SingleDebit.Checked Then
                DebitDetailsOption = "Single"
                ' The single-mode combos were checked above, so ToString is called without a
                ' guard.
                DebitPartyName = cb_DrPartyName.SelectedItem.ToString()
                debitAmount = cb_DrAmt.SelectedItem.ToString()
            Else
                DebitDetailsOption = "Multiple"
                ' Each ticked item is added after a leading comma, and the first comma is then
                ' stripped. For example, ticked "Cash" and "Bank" give ",Cash,Bank", which becomes
                ' "Cash,Bank". DebitDetail starts as Nothing, which string concatenation treats as
                ' empty.
                For i = 0 To chkl_AdditionalDetails.CheckedItems.Count - 1
                    DebitDetail = DebitDetail + "," + chkl_AdditionalDetails.CheckedItems(i).ToString()
                Next
                DebitDetail = DebitDetail.TrimStart(",")
            End If
            If rb_SingleCredit.Checked Then
                CreditDetailsOption = "Single"
                CreditPartyName = cb_CrPartyName.SelectedItem.ToString()
                CreditAmount = cb_CrAmt.SelectedItem.ToString()
            Else
                ' Credit names are joined with "*" instead of a comma. For example, "Sales" and
                ' "Tax" give "*Sales*Tax", which becomes "Sales*Tax". Any code that reads the
                ' saved row has to split the two fields on different separators.
                CreditDetailsOption = "Multiple"
                For i = 0 To chkl_DrOrCr.CheckedItems.Count - 1
                    CreditDetail = CreditDetail + "*" + chkl_DrOrCr.CheckedItems(i).ToString()
                Next
                CreditDetail = CreditDetail.TrimStart("*")
            End If
            ' Optional fields each sit in their own Try. An unselected combo makes ToString throw,
            ' the empty Catch swallows it, and the variable keeps Nothing, so one blank field does
            ' not stop the ones after it.
            Try
                TransType = cb_TransType.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                PartyName = cb_PartyLedgerName.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                BuyerName = cb_BuyerName.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                BillDueDate = cb_BillDueDate.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                InvoiceNo = cb_PurchaseInvoiceNo.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                EnteredByy = cb_EnteredBy.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                GSTINN = cb_GSTIN.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                GSTRegType = cb_GSTRegType.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                PanN = cb_Pan.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                Vat_Tin_No = cb_VatTinNo.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                CST_No = cb_CSTNo.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                Address = cb_Address1.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                CountryLed = cb_Country.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                StateNam = cb_StateName.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                PlaceOfSupp = cb_PlaceOfSupply.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            ' Cost-centre, bill-wise and inventory columns are read even when their checkbox is
            ' off, so any leftover selection is still saved.
            Try
                CostCate = cb_Category.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                CostCenteree = cb_CostCentre.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                CCDebit = cb_CCDebit.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                CCCredit = cb_CCCredit.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                BilTyp = cb_BillType.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                BilRefName = cb_RefName.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                CreditPeriodD = cb_CreditPeriod.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                BWDebit = cb_BWDebit.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                BWCredit = cb_BWCredit.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                ItemNam = cb_ItemName.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                LedItem = cb_LedgerItem.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                UOMM = cb_UOM.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                RateC = cb_Rate.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                QtyC = cb_Qty.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            Try
                GoD = cb_Godown.SelectedItem.ToString()
            Catch ex As Exception
            End Try
            ' AddLedDr is a String, so the Boolean is stored as its text form, "True" or "False".
            Try
                If Chk_AdditionalLedgers_Dr.Checked = True Then
                    AddLedDr = True
                Else
                    AddLedDr = False
                End If
            Catch ex As Exception
            End Try
            Try
                If Chk_AdditionalLedgers_Cr.Checked = True Then
                    AddLedCr = True
                Else
                    AddLedCr = False
                End If
            Catch ex As Exception
            End Try
            ' This also overwrites the shared GlobalVariable1.pfFolderPath. The database lives
            ' under CommonApplicationData\PRISAREX\T_CAAT\E2TDB.mdb, so every Windows user on the
            ' machine shares it.
            GlobalVariable1.pfFolderPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)
            ' Both the folder and the database file must already exist; the Open call below fails
            ' otherwise.
            Dim fileName As String = GlobalVariable1.pfFolderPath + "\PRISAREX\T_CAAT"
            Dim objCatalog2 As ADOX.Catalog = New ADOX.Catalog
            ' Uses the ACE OLEDB 12.0 provider against an .mdb file. That provider binds
            ' parameters by their position in the SQL, not by name.
            Dim sPath2 As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & fileName & "\E2TDB.mdb;Jet OLEDB:Database Password=;"
            Dim accessConnection3 As New OleDbConnection(sPath2)
            ' An exception while opening reaches the outer Catch, which ends the method with an
            ' error message.
            accessConnection3.Open()
            ' The delete and the insert both pass this transaction, which the OleDb provider needs
            ' for any command run on a connection that has an open transaction.
            Dim tx3 As OleDbTransaction = accessConnection3.BeginTransaction()
            Try
                ' Deleting and then inserting keeps one row per company name. The two commands are
                ' in a transaction, so if the insert fails, the delete is rolled back and that
                ' company keeps its saved row.
                Dim commandText = "Delete from [Servicesconfiguration] where CompanyName = ?"
                Dim command2 As OleDbCommand = New OleDbCommand(commandText, accessConnection3, tx3)
                ' The "?" name has no effect; the company name binds to the single placeholder in
                ' the WHERE clause.
                command2.Parameters.AddWithValue("?", ComapnyName)
                command2.ExecuteNonQuery()
                command2.Cancel()
            Catch ex As Exception

            End Try
            Try
                ' Because binding is positional, the column list here and the values array below
                ' must stay in the same order; each has 44 entries. Rate, Quantity and ItemLedger
                ' line up with RateC, QtyC and LedItem, which is not the order the variables were
                ' declared in.
                Dim commandTextt = "Insert Into [Servicesconfiguration] (CompanyName,VchDate,VoucherNumber,VoucherType,DebitDetailsOption,DebitPartyName,debitAmount,DebitDetails,CreditDetailsOption,CreditPartyName,CreditAmount,CreditDetails, TransType,PartyName,BuyerName,BillDueDate,InvoiceNo,EnteredBy,GSTIN,GSTRegType,Pan,VatTinNo,CSTNo,Address1,Country,StateName,PlaceOfSupply,CostCategory,CostCentre,CCDebit,CCCredit,BillType,BillRefName,CreditPeriod,BWDebit,BWCredit ,ItemName,Rate,Quantity,ItemLedger,UOM,Godown,AddLed_Dr,AddLed_Cr)Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                Dim values() As String = {ComapnyName, VchDate, VoucherNumber, VoucherType, DebitDetailsOption, DebitPartyName, debitAmount, DebitDetail, CreditDetailsOption, CreditPartyName, CreditAmount, CreditDetail, TransType, PartyName, BuyerName, BillDueDate, InvoiceNo, EnteredByy, GSTINN, GSTRegType, PanN, Vat_Tin_No, CST_No, Address, CountryLed, StateNam, PlaceOfSupp, CostCate, CostCenteree, CCDebit, CCCredit, BilTyp, BilRefName, CreditPeriodD, BWDebit, BWCredit, ItemNam, RateC, QtyC, LedItem, UOMM, GoD, AddLedDr, AddLedCr}
                Dim command3 As OleDbCommand = New OleDbCommand(commandTextt, accessConnection3, tx3)
                For Each value As String In values
                    ' Unselected fields are still Nothing at this point, and If(value, "") stores
                    ' them as empty text, so every column receives a parameter.
                    command3.Parameters.AddWithValue("?", If(value, ""))
                Next
                command3.ExecuteNonQuery()
                command3.Cancel()
                ' Commit makes the delete and the insert permanent together; only after this does
                ' the success message appear.
                tx3.Commit()
                MessageBox.Show("Configuration has been saved.")
            Catch ex As Exception
                MessageBox.Show("Could not save configuration. Please check selected fields.")
                ' Rollback also undoes the earlier delete in this transaction, so the company's
                ' previous saved row survives a failed insert.
                tx3.Rollback()
            Finally
                ' The connection is closed on both commit and rollback paths, so the Access file
                ' is not left with an open connection.
                accessConnection3.Close()
            End Try
        Catch ex As Exception
            ' Catches failures outside the inner Try blocks, such as a missing database file, a
            ' missing provider or a failed Open, and shows the exception text.
            MessageBox.Show("Could not save configuration. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
