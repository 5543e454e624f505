' Validates the column mapping picked on the receipts-and-payments conversion form and stores it
' as a configuration row for the company in the ReceiptAndPaymentConfiguration table of the local
' Access database. The click handler first runs a chain of checks that stops at the first missing
' choice. It then turns each selection into a string, leaving optional boxes as Nothing when
' nothing is picked. Finally it opens an OLE DB connection and replaces the company's row inside
' one transaction. It also writes the shared GlobalVariable1.pfFolderPath as a side effect.
Imports System.Data.OleDb
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports ADOX
Imports WINCER_GRD
Imports System.Text.RegularExpressions
Partial Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each validation failure shows its message or error icon and leaves with Exit Sub, so the
    ''' user sees one problem per click and nothing is written until every check passes. The outer
    ''' Try turns any other failure, such as a failed connection open, into an error box.
    ''' </summary>
    Private Sub Btn_saveConfiguration_Click(sender As Object, e As EventArgs) Handles btn_saveConfiguration.Click
        Try
            '--- Act-Bank-Case-6
            If rb_ImportBankStatement.Checked = True Then
                ' A file path is required only in bank-statement import mode. Other modes pass
                ' straight on to the company-name check.
                If txt_BrowsePath.Text = "" Then
                    MessageBox.Show("Please import the file to convert the data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            If txt_CompanyName.Text = "" Then
                MessageBox.Show("Please enter the company name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' At least one voucher type must be ticked. When both Payments and Receipts are
            ' ticked, a voucher-type column must also be chosen. A missing selection and the
            ' placeholder entry "----Select the column----" are both rejected.
            If chk_Payments.Checked = False And chk_Receipts.Checked = False Then
                MessageBox.Show("Please select the voucher type.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
                '-------Act-Bank-Case-9
            ElseIf chk_Payments.Checked = True And chk_Receipts.Checked = True And (cb_SplitVchTypeCol.SelectedItem = Nothing Or cb_SplitVchTypeCol.SelectedItem = "----Select the column----") Then
                MessageBox.Show("Please select the column for voucher type.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If cb_SelectDate.SelectedItem = Nothing Or cb_SelectDate.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the date column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If cb_VchNumber.SelectedItem = Nothing Or cb_VchNumber.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the voucher number column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If chk_Bank.Checked = False And chk_Cash.Checked = False Then
                MessageBox.Show("Please select the ledger type.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' This check tests only for a missing selection. Unlike the other column boxes, the
            ' placeholder text is not compared here.
            If cb_CrPartyName.SelectedItem Is Nothing Then
                MessageBox.Show("Please select the party ledger name column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Multiple amount columns are accepted only when both voucher types are ticked. With
            ' only Payments or only Receipts, the user must switch to a single amount column.
            If chk_Payments.Checked = True And chk_Receipts.Checked = False Then
                If rb_MultipleCredit.Checked = True Then
                    MessageBox.Show("Please select the single column with payment amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                '-------Act-Bank-Case-10
            ElseIf chk_Payments.Checked = False And chk_Receipts.Checked = True Then
                If rb_MultipleCredit.Checked = True Then
                    MessageBox.Show("Please select the single column with receipt amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            ' Single mode needs only cb_Amt1. In multiple mode, cb_Amt1 is taken as the receipt
            ' amount column and cb_Amt2 as the payment amount column, and both must be chosen.
            If rb_SingleCredit.Checked = True Then
                If cb_Amt1.SelectedItem = Nothing Or cb_Amt1.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                If cb_Amt1.SelectedItem = Nothing Or cb_Amt1.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Receipt Amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf cb_Amt2.SelectedItem = Nothing Or cb_Amt2.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the Payment Amount.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            ' The cost-centre and bill-wise checks flag the combo box with ErrorProvider1 instead
            ' of a message box. Only the first missing column gets its icon before the handler
            ' exits.
            If chk_CostCentreDetails.Checked = True Then
                If cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----" Then
                    Me.ErrorProvider1.SetError(Me.cb_Category, "Select the Cost Category column name.")
                    Exit Sub
                End If
                If cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----" Then
                    Me.ErrorProvider1.SetError(Me.cb_CostCentre, "Select the Cost Centre column name.")
                    Exit Sub
                End If
                '-------Act-Bank-Case-10(A)
                If Chk_Dr_Amt_as_CC_DR.Checked = True Then
                Else
                    ' When Chk_Dr_Amt_as_CC_DR is ticked, this debit-column check is skipped, so
                    ' no cost-centre debit column is needed. The credit column below is still
                    ' required.
                    If cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----" Then
                        Me.ErrorProvider1.SetError(Me.cb_CCDebit, "Select the Cost Centre Debit column name.")
                        Exit Sub
                    End If
                End If

                If cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----" Then
                    Me.ErrorProvider1.SetError(Me.cb_CCCredit, "Select the Cost Centre Credit column name.")
                    Exit Sub
                End If
            End If
            ' With bill-wise details on, all five bill columns must be chosen, checked in the
            ' order type, reference name, debit, credit, credit period.
            If chk_BillWiseDetails.Checked = True Then
                If cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----" Then
                    Me.ErrorProvider1.SetError(Me.cb_BillType, "Select the Bill Type column name.")
                    Exit Sub
                End If
                If cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----" Then
                    Me.ErrorProvider1.SetError(Me.cb_RefName, "Select the Bill Ref Name column name.")
                    Exit Sub
                End If
                If cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----" Then
                    Me.ErrorProvider1.SetError(Me.cb_BWDebit, "Select the Bill Wise Debit column name.")
                    Exit Sub
                End If
                If cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----" Then
                    Me.ErrorProvider1.SetError(Me.cb_BWCredit, "Select the Bill Wise Credit column name.")
                    Exit Sub
                End If
                If cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----" Then
                    Me.ErrorProvider1.SetError(Me.cb_CreditPeriod, "Select the Credit Period column name.")
                    Exit Sub
                End If
            End If
            ' Every value starts as Nothing. Any value still Nothing at insert time is stored as
            ' an empty string.
            Dim str_CompanyName As String = Nothing
            Dim str_VchSelectDate As String = Nothing
            Dim str_VchNumber As String = Nothing
            Dim str_VchType As String = Nothing
            Dim str_VchTypeCol As String = Nothing
            Dim str_BankOrCash As String = Nothing
            Dim str_BankNamecol As String = Nothing
            Dim str_BankOrCashLedgertype As String = Nothing
            Dim str_BankOrCashLedgerName As String = Nothing
            Dim str_PartyLedgerName As String = Nothing
            Dim str_Amttype As String = Nothing
            Dim str_Amtcol As String = Nothing
            Dim str_RcptAmtcol As String = Nothing
            Dim str_PymtAmtcol As String = Nothing
            Dim str_TransType As String = Nothing
            Dim str_PartyName As String = Nothing
            Dim str_BuyerName As String = Nothing
            Dim str_BillDueDate As String = Nothing
            Dim str_InvoiceNo As String = Nothing
            Dim str_EnteredBy As String = Nothing
            Dim str_GSTIN As String = Nothing
            Dim str_GSTRegType As String = Nothing
            Dim str_PAN As String = Nothing
            Dim str_VatTinNo As String = Nothing
            Dim str_CST As String = Nothing
            Dim str_Address As String = Nothing
            Dim str_Country As String = Nothing
            Dim str_StateName As String = Nothing
            Dim str_PlaceOfSupply As String = Nothing
            Dim str_CostCategory As String = Nothing
            Dim str_CostCentre As String = Nothing
            Dim str_CCDebit As String = Nothing
            Dim str_CCCredit As String = Nothing
            Dim str_BillType As String = Nothing
            Dim str_BillRefName As String = Nothing
            Dim str_CreditPeriod As String = Nothing
            Dim str_BWDebit As String = Nothing
            Dim str_BWCredit As String = Nothing
            str_CompanyName = txt_CompanyName.Text
            ' These ToString calls come after the checks above, which already stopped on a missing
            ' date or voucher-number selection.
            str_VchSelectDate = cb_SelectDate.SelectedItem.ToString
            str_VchNumber = cb_VchNumber.SelectedItem.ToString
            ' The three Ifs run in sequence, so later ones overwrite earlier ones. For example,
            ' Payments alone gives "Payments", Receipts alone gives "Receipts", and both give
            ' "Payments and Receipts" together with the split column.
            If chk_Payments.Checked = True Then
                str_VchType = "Payments"
            End If
            If chk_Receipts.Checked = True Then
                str_VchType = "Receipts"
            End If
            If chk_Payments.Checked = True And chk_Receipts.Checked = True Then
                str_VchType = "Payments and Receipts"
                str_VchTypeCol = cb_SplitVchTypeCol.SelectedItem.ToString
            End If
            ' The same overwrite order applies here: with both ticked the value ends as "Bank and
            ' Cash". The validation above guarantees at least one box is ticked, so the bank-name
            ' column is always read; with none chosen it is saved empty, as the conversion then
            ' takes the bank name typed in txt_BankName.
            If chk_Bank.Checked = True Then
                str_BankOrCash = "Bank"
            End If
            If chk_Cash.Checked = True Then
                str_BankOrCash = "Cash"
            End If
            If chk_Bank.Checked = True Or chk_Cash.Checked = True Then
                ' Convert.ToString returns an empty string for Nothing. An unselected bank-name
                ' box therefore gives "" here instead of raising an exception.
                str_BankNamecol = Convert.ToString(cb_BankName.SelectedItem)
            End If
            If chk_Bank.Checked = True And chk_Cash.Checked = True Then
                str_BankOrCash = "Bank and Cash"
            End If
            ' The party ledger column was checked for Nothing above, so ToString has a selected
            ' item to work on.
            str_PartyLedgerName = cb_CrPartyName.SelectedItem.ToString
            If rb_SingleCredit.Checked = True Then
                str_Amttype = "Single"
                ' Characters other than letters, digits, underscore and space are removed from the
                ' amount column name. For example, "Amount (Rs.)" becomes "Amount Rs". Only
                ' cb_Amt1 is cleaned this way; the payment column from cb_Amt2 is stored exactly
                ' as chosen.
                str_Amtcol = Regex.Replace(cb_Amt1.SelectedItem.ToString, "[^A-Za-z0-9_ ]", "")
            Else
                str_Amttype = "Multiple"
                str_RcptAmtcol = Regex.Replace(cb_Amt1.SelectedItem.ToString, "[^A-Za-z0-9_ ]", "")
                str_PymtAmtcol = cb_Amt2.SelectedItem.ToString
            End If
            ' Each optional box is read in its own Try. When nothing is selected, SelectedItem is
            ' Nothing and ToString throws. The empty Catch then leaves the variable as Nothing,
            ' and the remaining boxes are still read.
            Try
                str_TransType = cb_TransType.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_PartyName = cb_PartyName.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_BuyerName = cb_BuyerName.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_BillDueDate = cb_BillDueDate.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_InvoiceNo = cb_SalesRefNo.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_EnteredBy = cb_EnteredBy.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_GSTIN = cb_GSTIN.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_GSTRegType = cb_GSTRegType.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_PAN = cb_Pan.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_VatTinNo = cb_VatTinNo.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_CST = cb_CSTNo.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_Address = cb_Address1.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_Country = cb_Country.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_StateName = cb_StateName.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_PlaceOfSupply = cb_PlaceOfSupply.SelectedItem.ToString
            Catch ex As Exception
            End Try
            ' The cost-centre and bill-wise boxes are read whether or not their checkboxes are
            ' ticked. A column picked earlier is therefore saved even with the detail option
            ' switched off.
            Try
                str_CostCategory = cb_Category.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_CostCentre = cb_CostCentre.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_CCDebit = cb_CCDebit.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_CCCredit = cb_CCCredit.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_BillType = cb_BillType.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_BillRefName = cb_RefName.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_CreditPeriod = cb_CreditPeriod.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_BWDebit = cb_BWDebit.SelectedItem.ToString
            Catch ex As Exception
            End Try
            Try
                str_BWCredit = cb_BWCredit.SelectedItem.ToString
            Catch ex As Exception
            End Try

            ' This overwrites the shared global folder path with the machine-wide application data
            ' folder before the database path is built from it.
            GlobalVariable1.pfFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Dim sPath3 As String = GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT"


            Dim cat1 As New ADOX.Catalog
            ' The ACE OLE DB provider opens E2TDB.mdb in the WINCER\T_CAAT folder under that path.
            Dim strCAAT1 As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & sPath3 & "\E2TDB.mdb;Jet OLEDB:Database Password=;"
            Dim sqlstr As String
            Dim cn1 As OleDbConnection = New OleDbConnection(strCAAT1)
            ' The open is outside the inner Try. If it fails, the outer Catch shows the error and
            ' ends the handler, and nothing is deleted or saved.
            cn1.Open()
            Dim tx1 As OleDbTransaction = cn1.BeginTransaction()
            Try
                ' The earlier configuration for this company is deleted first, so a successful
                ' save leaves only the new row for it. A failure in the delete is ignored and the
                ' insert still runs. Both run in one transaction, so a failed insert keeps the
                ' saved row.
                Dim qryforBnkName As String = "Delete from [ReceiptAndPaymentConfiguration] where CompanyName = ?"
                Dim command As OleDbCommand = New OleDbCommand(qryforBnkName, cn1, tx1)
                ' The match is on the exact company name text typed in the form. A name differing
                ' only in spacing or spelling leaves the older row in place.
                command.Parameters.AddWithValue("?", If(str_CompanyName, ""))
                command.ExecuteNonQuery()
                command.Cancel()
            Catch ex As Exception
            End Try
            Try
                sqlstr = "Insert Into [ReceiptAndPaymentConfiguration] (CompanyName,VchDate,VoucherNumber,VoucherType,VoucherTypeColumn,BankOrcash,BankNamecol,BankOrcashCol,PartyLedgerName,TypeOfAmount,AmountCol,ReceiptAmountCol,PaymentAmountCol, TransType,PartyName,BuyerName,BillDueDate,InvoiceNo,EnteredBy,GSTIN,GSTRegType,Pan,VatTinNo,CSTNo,Address1,Country,StateName,PlaceOfSupply,CostCategory,CostCentre,CCDebit,CCCredit,BillType,BillRefName,CreditPeriod,BWDebit,BWCredit )Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                Dim comm1 As OleDbCommand = New OleDbCommand(sqlstr, cn1, tx1)
                ' OLE DB binds "?" placeholders by position, not by name. This array must
                ' therefore list its 37 values in the same order as the 37 columns above, and
                ' adding a column means adding its value at the matching index.
                Dim paramValues As String() = {str_CompanyName, str_VchSelectDate, str_VchNumber, str_VchType, str_VchTypeCol, str_BankOrCash, str_BankNamecol, str_BankOrCashLedgerName, str_PartyLedgerName, str_Amttype, str_Amtcol, str_RcptAmtcol, str_PymtAmtcol, str_TransType, str_PartyName, str_BuyerName, str_BillDueDate, str_InvoiceNo, str_EnteredBy, str_GSTIN, str_GSTRegType, str_PAN, str_VatTinNo, str_CST, str_Address, str_Country, str_StateName, str_PlaceOfSupply, str_CostCategory, str_CostCentre, str_CCDebit, str_CCCredit, str_BillType, str_BillRefName, str_CreditPeriod, str_BWDebit, str_BWCredit}
                For Each paramValue As String In paramValues
                    ' Unset values become empty strings instead of DBNull, so absent options are
                    ' saved as "" in every column.
                    comm1.Parameters.AddWithValue("?", If(paramValue, ""))
                Next
                comm1.ExecuteNonQuery()
                comm1.Cancel()
                ' Commit makes the delete and the insert permanent together. The confirmation
                ' appears only after both have succeeded.
                tx1.Commit()
                MessageBox.Show("Configuration has been saved.")
            Catch ex As Exception
                ' The message is shown before Rollback runs. Rolling back undoes the delete as
                ' well, so the company's previous configuration is restored.
                MessageBox.Show("Could not save configuration. Please check selected fields.")
                tx1.Rollback()
            Finally
                ' Closing in Finally releases the connection on both success and failure. If
                ' Rollback itself throws, the connection is still closed and the outer Catch
                ' reports the error.
                cn1.Close()
            End Try
        Catch ex As Exception
            ' This catches failures outside the inner blocks, such as the connection open or the
            ' ToString calls on required selections, and shows the exception text.
            MessageBox.Show("Could not save configuration. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
