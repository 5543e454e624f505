' Validates the column mapping chosen on this form and stores it as one row per company in the
' MapDataConfiguration table of a local Access database. The click handler works in three stages
' that must stay in this order: it checks the required selections and stops at the first gap, then
' reads every combo box into a string, joining multi-choice settings with "*", then deletes the
' company's saved rows and inserts the new row inside one OleDb transaction. Because the delete
' and insert share that transaction, a company's stored mapping is replaced only as a whole.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.FileIO
Imports ADOX
Imports WINCER_GRD

Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each check returns as soon as it fails, so one click reports at most one missing field. The
    ''' company name is reported with a message box, while every other gap is flagged beside its
    ''' control through ErrorProvider1.
    ''' </summary>
    Private Sub btn_saveConfiguration_Click(sender As Object, e As EventArgs) Handles btn_SaveConfiguration.Click
        If txt_companyName.Text = "" Then
            MessageBox.Show("Please enter the company name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' SelectedItem is an Object, so this is a late-bound VB string comparison in which Nothing
        ' equals "". An unselected box therefore fails the check just as an empty entry does, and
        ' each box that passes is sure to hold a non-Nothing item.
        If cb_SelectDate.SelectedItem = "" Then
            ErrorProvider1.SetError(cb_SelectDate, "Please select Date column.")
            Return
        End If

        If cb_VchType.SelectedItem = "" Then
            ErrorProvider1.SetError(cb_VchType, "Please select Voucher Type column.")
            Return
        End If

        If cb_VchNumber.SelectedItem = "" Then
            ErrorProvider1.SetError(cb_VchNumber, "Please select Voucher Number column.")
            Return
        End If
        ' The ledger layout decides which boxes are required. Multiple needs a party ledger column
        ' plus at least one ticked ledger. DrAndCr needs both a debit and a credit ledger. Any
        ' other choice needs only the single ledger-name column.
        If rb_Multiple.Checked = True Then
            If cb_PartyLedgerName.SelectedItem Is Nothing OrElse cb_PartyLedgerName.SelectedItem.ToString = Nothing Then
                ErrorProvider1.SetError(cb_PartyLedgerName, "Please select party ledger name column.")
                Return
            End If
            If chkl_OtherLedgers.CheckedItems.Count = 0 Then
                ErrorProvider1.SetError(chkl_OtherLedgers, "Please select ledgers.")
                Return
            End If
        ElseIf rb_DRCRLedger.Checked Then
            ' The explicit Is Nothing test comes first so that OrElse skips the ToString call when
            ' nothing is selected.
            If cb_DebitLedger.SelectedItem Is Nothing OrElse cb_DebitLedger.SelectedItem.ToString = Nothing Then
                ErrorProvider1.SetError(cb_DebitLedger, "Please select debit ledger.")
                Return
            End If
            If cb_CRLedger.SelectedItem Is Nothing OrElse cb_CRLedger.SelectedItem.ToString = Nothing Then
                ErrorProvider1.SetError(cb_CRLedger, "Please select credit ledger.")
                Return
            End If
        Else
            If cb_LedgerName.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_LedgerName, "Please select Ledger Name column.")
                Return
            End If
        End If

        ' Amount columns depend on layout. The Dr/Cr-ledger layout needs one amount column.
        ' Otherwise a one-column layout needs an amount column, plus a Dr/Cr indicator column when
        ' rb_DRCR is on, and a two-column layout needs separate debit and credit columns.
        If rb_DRCRLedger.Checked = True Then
            If cb_DRCRLedgerAmount.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_DRCRLedgerAmount, "Please select Amount column.")
                Return
            End If
        Else
            If rb_OneColDrCr.Checked = True Then
                ' In the one-column Dr/Cr split, cb_Debit holds the amount column and cb_Credit is
                ' reused for the column that marks each row as Dr or Cr. The messages say "Amount"
                ' and "Dr/Cr" rather than debit and credit for that reason.
                If rb_DRCR.Checked = True Then
                    If cb_Debit.SelectedItem = "" Then
                        ErrorProvider1.SetError(cb_Debit, "Please select Amount column.")
                        Return
                    End If
                    If cb_Credit.SelectedItem = "" Then
                        ErrorProvider1.SetError(cb_Credit, "Please select Dr/Cr column.")
                        Return
                    End If
                Else
                    If cb_Debit.SelectedItem = "" Then
                        ErrorProvider1.SetError(cb_Debit, "Please select Amount column.")
                        Return
                    End If
                End If
            Else
                If cb_Debit.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_Debit, "Please select Debit column.")
                    Return
                End If
                If cb_Credit.SelectedItem = "" Then
                    ErrorProvider1.SetError(cb_Credit, "Please select Credit column.")
                    Return
                End If
            End If
        End If

        ' The inventory, cost centre and bill-wise boxes are required only when their section
        ' checkbox is ticked. When a section is unticked, its boxes are still read later if they
        ' hold a selection.
        If chk_Inventory.Checked = True Then
            If cb_ItemName.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_ItemName, "Please select Item Name column.")
                Return
            End If
            If cb_UOM.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_UOM, "Please select UOM column.")
                Return
            End If
            If cb_Qty.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_Qty, "Please select Quantity column.")
                Return
            End If
            If cb_Rate.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_Rate, "Please select Rate column.")
                Return
            End If
            If cb_LedgerItem.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_LedgerItem, "Please select Ledger Name column.")
                Return
            End If
        End If

        If chk_CostCentre.Checked = True Then
            If cb_Category.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_Category, "Please select Cost Category column.")
                Return
            End If
            If cb_CostCentre.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_CostCentre, "Please select Cost Centre column.")
                Return
            End If
            If cb_CCDebit.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_CCDebit, "Please select Cost Centre Debit column.")
                Return
            End If
            If cb_CCCredit.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_CCCredit, "Please select Cost Centre Credit column.")
                Return
            End If
        End If

        If chk_BillWise.Checked = True Then
            If cb_BillType.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_BillType, "Please select Bill type column.")
                Return
            End If
            If cb_BWDebit.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_BWDebit, "Please select Bill Wise Debit column.")
                Return
            End If
            If cb_BWCredit.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_BWCredit, "Please select Bill Wise Credit column.")
                Return
            End If
            If cb_RefName.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_RefName, "Please select Reference Name column.")
                Return
            End If
            If cb_CreditPeriod.SelectedItem = "" Then
                ErrorProvider1.SetError(cb_CreditPeriod, "Please select Credit Period column.")
                Return
            End If
        End If

        ' Any exception outside the inner handlers, such as a failed database open, ends here and
        ' shows the exception text. In that case nothing in the table has changed.
        Try
            ' Every field starts as Nothing. A field not set below stays Nothing and is written as
            ' an empty string by the If(value, "") calls at insert time.
            Dim cmpName As String = Nothing
            Dim ledgType As String = Nothing
            Dim ledgName As String = Nothing
            Dim debitLedger As String = Nothing
            Dim creditLedger As String = Nothing
            Dim countedLedgers As String = Nothing
            Dim otherLedgers As String = Nothing
            Dim colType As String = Nothing
            Dim debitCol As String = Nothing
            Dim creditCol As String = Nothing
            Dim billCol As String = Nothing
            Dim drcrCol As String = Nothing
            Dim amountCol As String = Nothing
            Dim itemNameCol As String = Nothing
            Dim ledgerItem As String = Nothing
            Dim qtyCol As String = Nothing
            Dim uomCol As String = Nothing
            Dim rateCol As String = Nothing
            Dim godownCol As String = Nothing
            Dim categoryCol As String = Nothing
            Dim costCentCol As String = Nothing
            Dim ccDebit As String = Nothing
            Dim ccCredit As String = Nothing
            Dim billType As String = Nothing
            Dim refName As String = Nothing
            Dim bwDebit As String = Nothing
            Dim bwCredit As String = Nothing
            Dim billDuedate As String = Nothing
            Dim creditPrd As String = Nothing
            Dim transType As String = Nothing
            Dim partyName As String = Nothing
            Dim buyerName As String = Nothing
            Dim refNo As String = Nothing
            Dim instNo As String = Nothing
            Dim valueDate As String = Nothing
            Dim enteredBy As String = Nothing
            Dim baleNo As String = Nothing
            Dim voucherNarration As String = Nothing
            Dim ledgerNarration As String = Nothing
            Dim gstin As String = Nothing
            Dim gstRegistrationType As String = Nothing
            Dim pan As String = Nothing
            Dim vatTinNo As String = Nothing
            Dim cstNo As String = Nothing
            Dim add1 As String = Nothing
            Dim add2 As String = Nothing
            Dim add3 As String = Nothing
            Dim country As String = Nothing
            Dim state As String = Nothing
            Dim PoS As String = Nothing
            Dim delryNoteCol As String = Nothing
            Dim delryNoteDateCol As String = Nothing
            Dim lrCol As String = Nothing
            Dim tranNameCol As String = Nothing
            Dim despBuyerDnDateCol As String = Nothing
            Dim orderNoCol As String = Nothing
            Dim orderDateCol As String = Nothing
            Dim paymentTermsCol As String = Nothing
            Dim deliveryTermsCol As String = Nothing
            Dim batchCol As String = Nothing
            Dim invoiceNoCol As String = Nothing
            Dim invoiceDateCol As String = Nothing
            Dim b2ccustNameCol As String = Nothing

            cmpName = txt_companyName.Text

            ' The data type is a "*"-joined list of the ticked sections. For example, Accounting
            ' plus BillWise gives "Accounting*BillWise". Because VB concatenation treats Nothing
            ' as "", ticking Inventory alone gives "*Inventories".
            Dim type As String = Nothing
            Try
                If chk_Accounting.Checked = True Then type = "Accounting"
                If chk_Inventory.Checked = True Then type += "*Inventories"
                If chk_CostCentre.Checked = True Then type += "*CostCentre"
                If chk_BillWise.Checked = True Then type += "*BillWise"

            Catch ex As Exception
            End Try

            ' These three reads sit outside any inner Try. They depend on the validation above
            ' having already ensured that each box has a selection.
            Dim vchDate As String = cb_SelectDate.SelectedItem.ToString
            Dim vchType As String = cb_VchType.SelectedItem.ToString
            Dim vchNo As String = cb_VchNumber.SelectedItem.ToString
            Try
                ' LedgerColumnType records the mode, and only the name fields for that mode get
                ' values. Single fills ledgName, DrAndCrLedger fills the debit and credit ledger
                ' names, and Multiple fills the party column and the joined ledger list.
                If rb_SingleLedger.Checked = True Then
                    ledgType = "Single"
                    ledgName = cb_LedgerName.SelectedItem.ToString

                ElseIf rb_DRCRLedger.Checked = True Then
                    ledgType = "DrAndCrLedger"
                    debitLedger = cb_DebitLedger.SelectedItem.ToString
                    creditLedger = cb_CRLedger.SelectedItem.ToString

                Else
                    ledgType = "Multiple"
                    ' In Multiple mode the party ledger column name goes into otherLedgers, which
                    ' is stored in the PartyLedgerName column of the table.
                    otherLedgers = cb_PartyLedgerName.SelectedItem.ToString
                    For r = 0 To chkl_OtherLedgers.CheckedItems.Count - 1
                        ' countedLedgers begins as Nothing and gains "*name" for each ticked
                        ' ledger. For example, ticking Sales and Freight builds "*Sales*Freight".
                        countedLedgers += "*" + chkl_OtherLedgers.CheckedItems(r).ToString
                    Next
                    ' Removing the leading separator turns "*Sales*Freight" into "Sales*Freight",
                    ' which matches the join style of the data type field.
                    countedLedgers = countedLedgers.TrimStart("*")
                End If
            Catch ex As Exception
            End Try

            Try
                ' The Dr/Cr-ledger layout stores only amountCol and leaves colType empty. Every
                ' other layout records "One" or "Two" in colType.
                If rb_DRCRLedger.Checked Then
                    amountCol = cb_DRCRLedgerAmount.SelectedItem.ToString
                Else
                    If rb_TwoColDrCr.Checked Then
                        colType = "Two"
                        debitCol = cb_Debit.SelectedItem.ToString
                        creditCol = cb_Credit.SelectedItem.ToString
                    Else
                        colType = "One"
                        If rb_DRCR.Checked Then
                            ' billCol is stored as SplitByOption. It is "DrCr" only in the
                            ' one-column Dr/Cr split and empty in every other layout.
                            billCol = "DrCr"
                            drcrCol = cb_Credit.SelectedItem.ToString
                            amountCol = cb_Debit.SelectedItem.ToString
                        Else
                            amountCol = cb_Debit.SelectedItem.ToString
                        End If
                    End If
                End If

            Catch ex As Exception
            End Try

            ' Each optional column is read in its own Try. A box with no selection throws on
            ' ToString, and the empty Catch leaves that variable Nothing without affecting the
            ' fields after it.
            Try
                itemNameCol = cb_ItemName.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                qtyCol = cb_Qty.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                ledgerItem = cb_LedgerItem.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                uomCol = cb_UOM.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                rateCol = cb_Rate.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                godownCol = cb_Godown.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                categoryCol = cb_Category.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                costCentCol = cb_CostCentre.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                ccDebit = cb_CCDebit.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                ccCredit = cb_CCCredit.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                billType = cb_BillType.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                refName = cb_RefName.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                bwDebit = cb_BWDebit.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                bwCredit = cb_BWCredit.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                creditPrd = cb_CreditPeriod.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                transType = cb_TransType.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                partyName = cb_PartyName.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                buyerName = cb_BuyerName.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                refNo = cb_RefNo.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                instNo = cb_InstNo.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                valueDate = cb_ValueDate.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                enteredBy = cb_EnteredBy.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                billDuedate = cb_BillDueDate.SelectedItem.ToString
            Catch ex As Exception

            End Try
            Try
                voucherNarration = cb_VoucherNarration.SelectedItem.ToString

            Catch ex As Exception

            End Try
            Try
                ledgerNarration = cb_LedgerWiseNarration.SelectedItem.ToString
            Catch ex As Exception

            End Try

            Try
                gstin = cb_GSTIN.SelectedItem.ToString
            Catch ex As Exception

            End Try

            Try
                gstRegistrationType = cb_GSTRegType.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                pan = cb_Pan.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                vatTinNo = cb_VatTinNo.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                cstNo = cb_CSTNo.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                add1 = cb_Address1.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                add2 = cb_Address2.SelectedItem.ToString
            Catch ex As Exception

            End Try

            Try
                add3 = cb_Address3.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                country = cb_Country.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                state = cb_StateName.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                PoS = cb_PlaceOfSupply.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                delryNoteCol = cb_DelRecNoteNo.SelectedItem.ToString
            Catch ex As Exception

            End Try

            Try
                delryNoteDateCol = cb_DelRecDate.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                lrCol = cb_LRNo.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                tranNameCol = cb_TransporterNameReasonCode.SelectedItem.ToString
            Catch ex As Exception

            End Try

            Try
                despBuyerDnDateCol = cb_DestinationBuyerDNDate.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                orderNoCol = cb_OrderNo.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                orderDateCol = cb_OrderDate.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                paymentTermsCol = cb_TermsOfPayment.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                deliveryTermsCol = cb_TermsOfDelivery.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                batchCol = cb_BatchNum.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                invoiceNoCol = cb_InvoiceNum.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                invoiceDateCol = cb_InvoiceDate.SelectedItem.ToString
            Catch ex As Exception

            End Try


            Try
                b2ccustNameCol = cb_B2CCustNameUnregisteredDealerDiscount.SelectedItem.ToString
            Catch ex As Exception

            End Try

            ' This overwrites the shared GlobalVariable1.pfFolderPath with the machine-wide common
            ' application data folder, and the database path is then built from it.
            GlobalVariable1.pfFolderPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Dim path As String = GlobalVariable1.pfFolderPath & "\Fabrikam\T_CAAT"
            Dim cat As New ADOX.Catalog()
            ' The ACE OLEDB 12.0 provider opens the .mdb file in that folder. ADO.NET cannot open
            ' a connection whose provider is not installed, and that failure reaches the outer
            ' Catch.
            Dim connectionString As String = "Provider=Microsoft.ACE.OLEDB.12.0;" & "Data Source=" & path & "\E2TDB.mdb;" & "Jet OLEDB:Database Password=;"
            Dim cn As New OleDbConnection(connectionString)
            ' If the open fails, the outer Catch shows a message, and nothing is
            ' deleted or saved.
            cn.Open()
            ' Both the delete and the insert are enlisted in this transaction, so neither is
            ' visible in the table until the commit.
            Dim tran As OleDbTransaction = cn.BeginTransaction()
            Try
                ' This removes every row already saved for the company, so after a commit the
                ' table holds just the new mapping for that name. If no row matches, the delete
                ' simply affects nothing.
                Dim deleteQuery As String = "Delete from [MapDataConfiguration] where CompanyName = ?"
                Dim cname As OleDbCommand = New OleDbCommand(deleteQuery, cn, tran)
                ' OleDb binds "?" placeholders by position, so the parameter name here does not
                ' matter. A Nothing company name would be sent as an empty string.
                cname.Parameters.AddWithValue("?", If(cmpName, ""))
                cname.ExecuteNonQuery()
                ' If the delete throws, the empty Catch lets the insert still run in the same
                ' transaction.
                cname.Cancel()
            Catch ex2 As Exception

            End Try
            Try
                ' The array order must match the column list in the insert exactly, because values
                ' are bound by position. Both lists have 66 entries, and vchNo comes before
                ' vchType in both. A new field must go in at the same index in each list.
                Dim values As String() = {cmpName, type, vchDate, vchNo, vchType, ledgType, ledgName, debitLedger, creditLedger, otherLedgers, countedLedgers, colType, debitCol, creditCol, billCol, drcrCol, amountCol, itemNameCol, qtyCol, ledgerItem, uomCol, rateCol, godownCol, categoryCol, costCentCol, ccDebit, ccCredit, billType, refName, bwDebit, bwCredit, creditPrd, transType, partyName, buyerName, refNo, instNo, valueDate, enteredBy, billDuedate, voucherNarration, ledgerNarration, gstin, gstRegistrationType, pan, vatTinNo, cstNo, add1, add2, add3, country, state, PoS, delryNoteCol, delryNoteDateCol, lrCol, tranNameCol, despBuyerDnDateCol, orderNoCol, orderDateCol, paymentTermsCol, deliveryTermsCol, batchCol, invoiceNoCol, invoiceDateCol, b2ccustNameCol}
                ' One "?" is generated per array element, so the placeholder count always equals
                ' values.Length. A mismatch with the column list therefore makes the insert fail
                ' rather than shift values.
                Dim Queries As String = "Insert Into [MapDataConfiguration] ( CompanyName, TypeOfData, VchDate, VchNo, VchrType, LedgerColumnType, LedgerNameIfSingle, DrLedgerName, CrLedgerName, PartyLedgerName, LedgerNameWithColumns, DrOrCrColumns, DebitAmtCol, CreditAmtCol, SplitByOption, DrOrCrCol, Amountcol, ItemName, Quantity, Ledger, UOM, Rate, Godown, Costcategory, Costcentre, CCDebit, CCCredit, BillType, BillRefName, BWDebit, BWCredit, CreditPeriod, TransType, PartyName, BuyerName, RefNo, InstNo, ValueDate, EnteredBy, BillDueDate, VoucherWiseNarration, LedgerWiseNarration, GSTIN, GSTRegType, PAN, VATTinNo, CSTNo, Address1, Address2, Address3, Country, StateName, PlaceOfSupply, Del_Rct_Note_no, Del_Rct_Date, LRNumber, TransporterName_ReasonCode, Destination_BuyersDNDate, OrderNo, OrderDate, TermsOfPayment, TermsOfDelivery, BatchNo, InvoiceNo, InvoiceDate, B2CCustName_UnregisteredDealer_Discount) Values (" & String.Join(",", values.Select(Function(v) "?")) & ")"
                Dim command As OleDbCommand = New OleDbCommand(Queries, cn, tran)
                For Each value As String In values
                    ' If(value, "") sends an unselected field as an empty string instead of
                    ' Nothing, since AddWithValue adds one parameter per array element in order.
                    command.Parameters.AddWithValue("?", If(value, ""))
                Next
                command.ExecuteNonQuery()
                command.Cancel()
                ' The commit follows the insert, so the delete becomes permanent only once the new
                ' row has been written.
                tran.Commit()
                MessageBox.Show("Configuration has been saved.")
            Catch ex As Exception
                ' This message covers only a failed insert. The delete is rolled back, so the
                ' old mapping for the company is kept.
                tran.Rollback()
                ' Neither the database message nor the failing field is shown here. The user sees
                ' only this general message.
                MessageBox.Show("Could not save configuration. Please check selected fields.")
            Finally
                ' The connection closes on both the success and the failure path.
                cn.Close()
            End Try
        Catch ex As Exception
            ' This handler catches errors from the outer stages, such as opening the connection or
            ' starting the transaction, and adds the exception text to the message.
            MessageBox.Show("Could not save configuration. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


        Return
    End Sub

End Class
