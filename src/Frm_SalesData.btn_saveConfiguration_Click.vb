' Validates the import mapping a user has built on the sales data form and stores it as one row
' per company in the SalesAndPurchaseConfiguration table of a local Access database. The click
' handler runs in two phases. First, a validation pass stops at the first missing required choice.
' Then a collection pass turns the form's combo boxes, checkboxes, radio buttons and grids into
' plain strings. Those strings go, in a fixed order, into one parameterised insert that follows a
' delete of the company's old row inside a single OLE DB transaction. Data column names are stored
' as text, and multi-value settings are stored as lists joined with "*".
Imports Microsoft.Office.Interop
Imports WINCER_Tab.CustomTabControl
Imports System.Data.OleDb
Imports WINCER_GRD
Imports System.Runtime.InteropServices
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Microsoft.Win32.TaskScheduler
Imports System.Security.Principal

Partial Public Class Frm_SalesData
    Inherits Form


    ''' <summary>
    ''' Handles the save button. Nothing is written unless every check in the first Try passes. Each
    ''' failed check either shows a message box or sets an ErrorProvider message on the control and
    ''' leaves the method, so the database is opened only after validation finishes normally. The
    ''' second Try owns the whole save. Its final catch shows the generic failure message for
    ''' anything the inner handlers do not catch.
    ''' </summary>
    Private Sub btn_saveConfiguration_Click(sender As Object, e As EventArgs) Handles btn_saveConfiguration.Click

        ' Validation phase. Any exception raised while the controls are checked becomes the
        ' generic failure message below and ends the method before anything is saved.
        Try
            ' The company name is the value the old row is deleted by later, so it is checked
            ' first. In Visual Basic an empty Text equals "", so a blank box stops here.
            If txt_CompanyName.Text = "" Then
                MessageBox.Show("Please enter/select the company name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Each combo box can hold the item "----Select the column----", and picking it counts
            ' the same as picking nothing. This test uses OrElse, so ToString runs only when an
            ' item is actually selected, and an item whose text is empty is also rejected.
            If cb_SelectDate.SelectedItem = Nothing OrElse cb_SelectDate.SelectedItem.ToString() = "" OrElse cb_SelectDate.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the Date Column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Voucher number, voucher type and ledger name are required in every mode. The save
            ' phase reads them with ToString, so they must be present by then. Each test treats
            ' both no selection and the placeholder item as missing.
            If cb_VchNumber.SelectedItem = Nothing Or cb_VchNumber.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the voucher number Column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If cb_VchType.SelectedItem = Nothing Or cb_VchType.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the voucher type Column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If cb_LedgerName.SelectedItem = Nothing Or cb_LedgerName.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the Ledger Name Column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' Cost centre columns matter only when cost centre details are included. From here on
            ' a failure sets an ErrorProvider message on the control instead of showing a message
            ' box, so the user sees an error icon beside the field that needs a value.
            If chk_CostCentreDetails.Checked = True Then
                If cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Category, "Select the Cost Category column name.")
                    Exit Sub
                ElseIf cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CostCentre, "Select the Cost Centre column name.")
                    Exit Sub
                ElseIf Chk_Dr_Amt_as_CC_DR.Checked = True Then

                Else
                    ' Reached only when category and cost centre are chosen and the debit-amount
                    ' option is off. The cost centre debit column is then required.
                    If cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_CCDebit, "Select the Cost Centre Debit column name.")
                        Exit Sub
                    End If
                End If
                ' Second pass over debit and credit. With Chk_Dr_Amt_as_CC_DR checked the debit
                ' test is skipped, but the credit column is still required. For example, with the
                ' option checked and no credit column picked, the first condition is False, so the
                ' ElseIf runs and flags cb_CCCredit.
                If Chk_Dr_Amt_as_CC_DR.Checked = False AndAlso (cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_CCDebit, "Select the Cost Centre Debit column name.")
                    Exit Sub
                ElseIf cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CCCredit, "Select the Cost Centre Credit column name.")
                    Exit Sub
                End If

            End If
            ' With bill-wise details on, all five bill columns are required. They are tested in
            ' the order type, reference name, debit, credit, credit period, and only the first
            ' missing one is flagged.
            If ch_BillWiseDetails.Checked = True Then
                If cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BillType, "Select the Bill Type column name.")
                    Exit Sub
                ElseIf cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_RefName, "Select the Bill Ref Name column name.")
                    Exit Sub
                ElseIf cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BWDebit, "Select the Bill Wise Debit column name.")
                    Exit Sub
                ElseIf cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_BWCredit, "Select the Bill Wise Credit column name.")
                    Exit Sub
                ElseIf cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CreditPeriod, "Select the Credit Period column name.")
                    Exit Sub
                End If
            End If
            ' Inventory columns follow the same rule: item name, quantity, unit, rate and item
            ' ledger must all be chosen when inventory details are on. The godown column is not
            ' checked here.
            If chk_InventoryDetails.Checked = True Then
                If cb_ItemName.SelectedItem = Nothing Or cb_ItemName.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_ItemName, "Select the Item Name column name.")
                    Exit Sub
                ElseIf cb_Qty.SelectedItem = Nothing Or cb_Qty.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Qty, "Select the Quantity column name.")
                    Exit Sub
                ElseIf cb_UOM.SelectedItem = Nothing Or cb_UOM.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_UOM, "Select the UOM column name.")
                    Exit Sub
                ElseIf cb_Rate.SelectedItem = Nothing Or cb_Rate.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_Rate, "Select the Rate column name.")
                    Exit Sub
                ElseIf cb_LedgerItem.SelectedItem = Nothing Or cb_LedgerItem.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_LedgerItem, "Select the Ledger for the item column name.")
                    Exit Sub
                End If
            End If
            ' Single-transaction mode, where each tax type has one ledger and one amount column
            ' for the whole file. The multi-rate modes are validated in the Else branch.
            If rb_SingleTrans.Checked = True Then

                ' With the header option on, the ledger name is taken from the amount column's
                ' header, so no typed ledger is needed.
                If chk_GSTSalesasHeader.Checked = True Then
                    'Nothing to do
                Else
                    ' Text = Nothing is True for an empty box, because Visual Basic compares a
                    ' String with Nothing as if Nothing were an empty string.
                    If txt_GSTSales.Text = Nothing Then
                        ErrorProvider1.SetError(txt_GSTSales, "Please select the GST Ledger.")
                        Exit Sub
                    End If
                End If

                ' The sales amount column is required whatever the ledger option is. The save
                ' phase reads it both as SingleGSTAmount and, under the header option, as the
                ' ledger.
                If cb_CrAmt.SelectedItem = Nothing Or cb_CrAmt.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CrAmt, "Please select the GST sales amount.")
                    Exit Sub
                End If

                ' IGST, CGST, SGST, cess, discount and round-off all follow one pairing rule: a
                ' typed ledger and a chosen amount column must appear together, unless the header
                ' option is on. IGST with the header option off works like this. An amount column
                ' chosen with a blank ledger flags txt_IGSTLedger. A typed ledger with no amount
                ' column flags cb_IGSTAmt. Both blank passes.
                If chk_IGSTAsLedger.Checked = True Then
                    'Nothing to do
                Else
                    If txt_IGSTLedger.Text = Nothing And cb_IGSTAmt.SelectedItem <> Nothing And cb_IGSTAmt.SelectedItem <> "----Select the column----" Then
                        ErrorProvider1.SetError(txt_IGSTLedger, "Please select the IGST Ledger.")
                        Exit Sub
                    End If
                End If
                ' This half of the pair runs even when the header option is on, so a typed ledger
                ' always needs an amount column.
                If txt_IGSTLedger.Text <> Nothing And (cb_IGSTAmt.SelectedItem = Nothing Or cb_IGSTAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_IGSTAmt, "Please select the IGST Amount.")
                    Exit Sub
                End If

                ' The same ledger-and-amount pairing, applied to CGST.
                If chk_CGSTasHeader.Checked = True Then
                    'Nothing to do
                Else
                    If txt_CGSTLedger.Text = Nothing And cb_CGSTAmt.SelectedItem <> Nothing And cb_CGSTAmt.SelectedItem <> "----Select the column----" Then
                        ErrorProvider1.SetError(txt_CGSTLedger, "Please select the CGST Ledger.")
                        Exit Sub
                    End If
                End If
                If txt_CGSTLedger.Text <> Nothing And (cb_CGSTAmt.SelectedItem = Nothing Or cb_CGSTAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_CGSTAmt, "Please select the CGST Amount.")
                    Exit Sub
                End If

                ' The same pairing, applied to SGST with chk_SGSTAsLedger as the header switch.
                If chk_SGSTAsLedger.Checked = True Then
                    'Nothing to do
                Else
                    If txt_SGSTLedger.Text = Nothing And cb_SGSTAmt.SelectedItem <> Nothing And cb_SGSTAmt.SelectedItem <> "----Select the column----" Then
                        ErrorProvider1.SetError(txt_SGSTLedger, "Please select the SGST Ledger.")
                        Exit Sub
                    End If
                End If
                If txt_SGSTLedger.Text <> Nothing And (cb_SGSTAmt.SelectedItem = Nothing Or cb_SGSTAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_SGSTAmt, "Please select the SGST Amount.")
                    Exit Sub
                End If

                ' The same pairing, applied to cess with chk_CessAsHeader as the header switch.
                If chk_CessAsHeader.Checked = True Then
                    'Nothing to do
                Else
                    If txt_CessLedger.Text = Nothing And cb_CessAmt.SelectedItem <> Nothing And cb_CessAmt.SelectedItem <> "----Select the column----" Then
                        ErrorProvider1.SetError(txt_CessLedger, "Please select the Cess Ledger.")
                        Exit Sub
                    End If
                End If
                If txt_CessLedger.Text <> Nothing And (cb_CessAmt.SelectedItem = Nothing Or cb_CessAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_CessAmt, "Please select the Cess Amount.")
                    Exit Sub
                End If

                ' The same pairing, applied to the discount ledger and the discount amount column.
                If chk_discountAsHeader.Checked = True Then
                    'Nothing to do
                Else
                    If txt_DiscountLedger.Text = Nothing And cb_discountAmt.SelectedItem <> Nothing And cb_discountAmt.SelectedItem <> "----Select the column----" Then
                        ErrorProvider1.SetError(txt_DiscountLedger, "Please select the SGST Ledger.")
                        Exit Sub
                    End If
                End If
                If txt_DiscountLedger.Text <> Nothing And (cb_discountAmt.SelectedItem = Nothing Or cb_discountAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_discountAmt, "Please select the SGST Amount.")
                    Exit Sub
                End If

                ' The same pairing, applied to the round-off ledger and the round-off amount
                ' column.
                If chk_roundoffAsHeader.Checked = True Then
                    'Nothing to do
                Else
                    If txt_RoundOffLedger.Text = Nothing And cb_roundoffAmt.SelectedItem <> Nothing And cb_roundoffAmt.SelectedItem <> "----Select the column----" Then
                        ErrorProvider1.SetError(txt_RoundOffLedger, "Please select the Round Off Ledger.")
                        Exit Sub
                    End If
                End If
                If txt_RoundOffLedger.Text <> Nothing And (cb_roundoffAmt.SelectedItem = Nothing Or cb_roundoffAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_roundoffAmt, "Please select the Round Off Amount.")
                    Exit Sub
                End If

            Else
                ' Multi-rate modes. In rows mode, auto entry maps the values of a rate column to
                ' ledgers through two grids. In columns mode, the amount columns are listed in
                ' their own grid.
                If rb_MultipleRows.Checked = True Then
                    ' Manual entry in rows mode adds no checks. Its amount columns are saved as
                    ' picked, including empty ones.
                    If rb_ManualEntry.Checked = True Then

                    Else
                        'Auto fetch either CGST,SGST for separate rows
                        If (cb_CGSTAmt2.SelectedItem <> Nothing And cb_CGSTAmt2.SelectedItem <> "----Select the column----") Or (cb_SGSTAmt2.SelectedItem <> Nothing And cb_SGSTAmt2.SelectedItem <> "----Select the column----") Then
                            ' In auto mode, once a CGST or SGST amount column is chosen, a rate
                            ' column must be chosen too. This test looks only at whether an item
                            ' is selected.
                            If (cb_ColumnToSegragateCGSTSGST.SelectedItem = Nothing) Then
                                ErrorProvider1.SetError(cb_ColumnToSegragateCGSTSGST, "Please select the CGST/SGST Rate Column.")
                                Exit Sub
                            End If
                            ' Every filled grid row needs its sales, CGST and SGST ledger names,
                            ' while the cess ledger may stay empty. The grid's blank new-entry row
                            ' is skipped. Convert.ToString turns a cell that was never edited into
                            ' "", so the emptiness test also works on such cells.
                            For Each _row As DataGridViewRow In dgv_SegrgatedDataCGSTSGST.Rows
                                If Not _row.IsNewRow AndAlso (Convert.ToString(_row.Cells("GSTSalesLedger").Value) = "" Or Convert.ToString(_row.Cells("CGSTRateLedger").Value) = "" Or Convert.ToString(_row.Cells("SGSTRateLedger").Value) = "") Then
                                    MessageBox.Show("CGST/SGST Ledger name cells cannot be empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                            Next
                        End If

                        ' The IGST grid is checked the same way, but only when an IGST amount
                        ' column is chosen. Each of its rows needs the sales and IGST ledger
                        ' names.
                        If cb_IGSTAmt2.SelectedItem <> Nothing And cb_IGSTAmt2.SelectedItem <> "----Select the column----" Then
                            If (cb_ColumnToSegragateIGST.SelectedItem = Nothing) Then
                                ErrorProvider1.SetError(cb_ColumnToSegragateIGST, "Please select the IGST Rate Column.")
                                Exit Sub
                            End If
                            For Each _row As DataGridViewRow In dgv_SegrgatedDataIGST.Rows
                                If Not _row.IsNewRow AndAlso (Convert.ToString(_row.Cells("GSTSalesLedger").Value) = "" Or Convert.ToString(_row.Cells("IGSTRateLedger").Value) = "") Then
                                    MessageBox.Show("IGST Ledger name cells cannot be empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    Exit Sub
                                End If
                            Next
                        End If

                    End If
                Else
                    ' Columns mode adds no checks for either manual or auto entry. Its grid is
                    ' saved as it stands.
                    If rb_ManualEntry.Checked = True Then
                        'For manual validation

                    Else
                        'For Auto validation
                    End If
                End If

            End If
        Catch ex As Exception
            ' Reached when reading a control throws during validation. No row has been deleted or
            ' written at this point.
            MessageBox.Show("Could not save configuration. Please check selected fields.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        ' Save phase. Every setting starts as Nothing and stays Nothing when its mode is not in
        ' use. The insert writes each Nothing as an empty string, so one fixed column list serves
        ' every mode.
        Try
            Dim CompanyName As String = Nothing
            Dim strDate As String = Nothing
            Dim strVchType As String = Nothing
            Dim strLedgerName As String = Nothing

            Dim VchNumber As String = Nothing
            Dim GSTRateColType As String = Nothing

            Dim SingleGSTLedger As String = Nothing
            Dim SingleGSTAmount As String = Nothing
            Dim SingleIGSTLedger As String = Nothing
            Dim SingleIGSTAmount As String = Nothing
            Dim SingleCGSTLedger As String = Nothing
            Dim SingleCGSTAmount As String = Nothing
            Dim SingleSGSTLedger As String = Nothing
            Dim SingleDiscountLedger As String = Nothing
            Dim SingleRoundOffLedger As String = Nothing
            Dim SingleSGSTAmount As String = Nothing
            Dim SingleDiscountAmount As String = Nothing
            Dim SingleRoundOffAmount As String = Nothing
            Dim SingleCessLedger As String = Nothing
            Dim SingleCessAmount As String = Nothing

            Dim MultipleTypeTrans As String = Nothing
            Dim SelectGSTLedgername As String = Nothing
            Dim MultiRowManualGSTAmount As String = Nothing
            Dim MultiRowManualIGSTAmount As String = Nothing
            Dim MultiRowManualCGSTAmount As String = Nothing
            Dim MultiRowManualSGSTAmount As String = Nothing
            Dim MultiRowManualCessAmount As String = Nothing

            Dim MultiRowAutoGSTAmount As String = Nothing
            Dim MultiRowAutoIGSTAmount As String = Nothing
            Dim MultiRowAutoCGSTAmount As String = Nothing
            Dim MultiRowAutoSGSTAmount As String = Nothing
            Dim MultiRowAutoCessAmount As String = Nothing
            Dim MultiRowCGSTSGSTRateCol As String = Nothing
            Dim MultiRowGSTLedgerNames As String = Nothing
            Dim MultiRowCGSTLedgerNames As String = Nothing
            Dim MultiRowSGSTLedgerNames As String = Nothing
            Dim MultiRowCessLedgerNames As String = Nothing
            Dim MultiRowIGSTRateCol As String = Nothing
            Dim MultiRowIGSTGSTLedgerNames As String = Nothing
            Dim MultiRowIGSTLedgerNames As String = Nothing
            Dim MultiRowIGSTCessLedgerNames As String = Nothing

            Dim MultiColManualGSTAmount As String = Nothing
            Dim MultiColManualIGSTAmount As String = Nothing
            Dim MultiColManualCGSTAmount As String = Nothing
            Dim MultiColManualSGSTAmount As String = Nothing
            Dim MultiColManualCessAmount As String = Nothing
            Dim MultiColAutoGSTLedgerNames As String = Nothing
            Dim MultiColAutoGSTAmount As String = Nothing
            Dim MultiColAutoIGSTLedgerNames As String = Nothing
            Dim MultiColAutoIGSTAmount As String = Nothing
            Dim MultiColAutoCGSTLedgerNames As String = Nothing
            Dim MultiColAutoCSGTAmount As String = Nothing
            Dim MultiColAutoSGSTLedgerNames As String = Nothing
            Dim MultiColAutoSGSTAmount As String = Nothing
            Dim MultiColAutoCessLedgerName As String = Nothing
            Dim MultiColAutoCessAmount As String = Nothing

            Dim GSTIN1 As String = Nothing
            Dim GSTIN As String = Nothing
            Dim GSTRegType As String = Nothing
            Dim PlaceOfSupply As String = Nothing
            Dim SalesRefNo As String = Nothing
            Dim TransType As String = Nothing
            Dim PartyName As String = Nothing
            Dim BuyerName As String = Nothing
            Dim BillDueDate As String = Nothing
            Dim EnteredBy As String = Nothing
            Dim Pan As String = Nothing
            Dim VatTinNo As String = Nothing
            Dim CSTNo As String = Nothing


            Dim Address1 As String = Nothing
            Dim Country As String = Nothing
            Dim StateName As String = Nothing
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
            Dim Ledger As String = Nothing
            Dim Rate As String = Nothing
            Dim Quantity As String = Nothing
            Dim UOM As String = Nothing
            Dim Godown As String = Nothing
            Dim SingleGSTLedgerOption As String = Nothing
            Dim SingleIGSTLedgerOption As String = Nothing
            Dim SingleSGSTLedgerOption As String = Nothing
            Dim SingleCGSTLedgerOption As String = Nothing
            Dim SingleCessLedgerOption As String = Nothing
            Dim DiscountLedgerOption As String = Nothing
            Dim RoundOffLedgerOption As String = Nothing
            ' Records which import the mapping belongs to. If none of the four radio buttons is
            ' checked, the value stays Nothing and is stored as an empty string.
            Dim Function_Type As String = Nothing
            If rb_Sales.Checked = True Then
                Function_Type = "Sales"
            ElseIf RB_Sales_Purchase.Checked = True Then
                Function_Type = "Sales&Purchase"
            ElseIf RB_Sales_Return.Checked = True Then
                Function_Type = "Sales&Return"
            ElseIf Rb_DeliveryNote.Checked = True Then
                Function_Type = "DeliveryNote"
            End If

            ' These five were checked above, so their SelectedItem is not Nothing here and
            ' ToString has a value to read.
            CompanyName = txt_CompanyName.Text
            strDate = cb_SelectDate.SelectedItem.ToString()
            strVchType = cb_VchType.SelectedItem.ToString()
            strLedgerName = cb_LedgerName.SelectedItem.ToString()
            VchNumber = cb_VchNumber.SelectedItem.ToString()

            ' In single mode each tax gets an option, a ledger value and an amount column name.
            ' The option says where the ledger comes from. Column stores the name of the data
            ' column that holds ledger names. Header stores the amount column's name. Manual
            ' stores the typed ledger text.
            If rb_SingleTrans.Checked = True Then
                GSTRateColType = "Single"
                ' Each tax has its own Try, so a missing selection blanks only that tax.
                ' SelectedItem.ToString throws when nothing is chosen. The option and ledger are
                ' assigned before the amount, so a Column choice with a ledger column but no
                ' amount column keeps its option and ledger and leaves the amount Nothing.
                Try
                    If chk_GSTSalesOPtion.Checked = True Then
                        SingleGSTLedgerOption = "Column"
                        SingleGSTLedger = cb_GSTSales.SelectedItem.ToString()
                    ElseIf chk_GSTSalesasHeader.Checked = True Then
                        SingleGSTLedgerOption = "Header"
                        SingleGSTLedger = cb_CrAmt.SelectedItem.ToString()
                    Else
                        SingleGSTLedgerOption = "Manual"
                        SingleGSTLedger = txt_GSTSales.Text
                    End If

                    ' The amount column is read whichever option was taken. Under the header
                    ' option it equals the ledger value set just above.
                    SingleGSTAmount = cb_CrAmt.SelectedItem.ToString()
                Catch ex As Exception

                End Try
                ' IGST uses the same three-way choice. The checkbox names differ from tax to tax
                ' (AsLedger, asHeader, AsHeader), but each selects the header option.
                Try
                    If chk_IGSTOPtion.Checked = True Then
                        SingleIGSTLedgerOption = "Column"
                        SingleIGSTLedger = cb_IGSTLedger.SelectedItem.ToString()
                    ElseIf chk_IGSTAsLedger.Checked = True Then
                        SingleIGSTLedgerOption = "Header"
                        SingleIGSTLedger = cb_IGSTAmt.SelectedItem.ToString()
                    Else
                        SingleIGSTLedgerOption = "Manual"
                        SingleIGSTLedger = txt_IGSTLedger.Text
                    End If
                    SingleIGSTAmount = cb_IGSTAmt.SelectedItem.ToString()
                Catch ex As Exception

                End Try
                ' CGST and SGST repeat the IGST pattern with their own controls.
                Try
                    If chk_CGSTOption.Checked = True Then
                        SingleCGSTLedgerOption = "Column"
                        SingleCGSTLedger = cb_CGSTLedger.SelectedItem.ToString()
                    ElseIf chk_CGSTasHeader.Checked = True Then
                        SingleCGSTLedgerOption = "Header"
                        SingleCGSTLedger = cb_CGSTAmt.SelectedItem.ToString()
                    Else
                        SingleCGSTLedgerOption = "Manual"
                        SingleCGSTLedger = txt_CGSTLedger.Text
                    End If
                    SingleCGSTAmount = cb_CGSTAmt.SelectedItem.ToString()
                Catch ex As Exception

                End Try
                Try
                    If chk_SGSTOption.Checked = True Then
                        SingleSGSTLedgerOption = "Column"
                        SingleSGSTLedger = cb_SGSTLedger.SelectedItem.ToString()
                    ElseIf chk_SGSTAsLedger.Checked = True Then
                        SingleSGSTLedgerOption = "Header"
                        SingleSGSTLedger = cb_SGSTAmt.SelectedItem.ToString()
                    Else
                        SingleSGSTLedgerOption = "Manual"
                        SingleSGSTLedger = txt_SGSTLedger.Text
                    End If
                    SingleSGSTAmount = cb_SGSTAmt.SelectedItem.ToString()
                Catch ex As Exception

                End Try
                ' Discount and round-off use the same Column, Header and Manual choice. They
                ' record it in DiscountLedgerOption and RoundOffLedgerOption.
                Try
                    If chk_discountOption.Checked = True Then
                        DiscountLedgerOption = "Column"
                        SingleDiscountLedger = cb_discountLedger.SelectedItem.ToString()
                    ElseIf chk_discountAsHeader.Checked = True Then
                        DiscountLedgerOption = "Header"
                        SingleDiscountLedger = cb_discountAmt.SelectedItem.ToString()
                    Else
                        DiscountLedgerOption = "Manual"
                        SingleDiscountLedger = txt_DiscountLedger.Text
                    End If
                    SingleDiscountAmount = cb_discountAmt.SelectedItem.ToString()
                Catch ex As Exception

                End Try
                Try
                    If chk_roundoffOption.Checked = True Then
                        RoundOffLedgerOption = "Column"
                        SingleRoundOffLedger = cb_roundoffLedger.SelectedItem.ToString()
                    ElseIf chk_roundoffAsHeader.Checked = True Then
                        RoundOffLedgerOption = "Header"
                        SingleRoundOffLedger = cb_roundoffAmt.SelectedItem.ToString()
                    Else
                        RoundOffLedgerOption = "Manual"
                        SingleRoundOffLedger = txt_RoundOffLedger.Text
                    End If
                    SingleRoundOffAmount = cb_roundoffAmt.SelectedItem.ToString()
                Catch ex As Exception

                End Try
                ' Cess takes its column choice from chk_OthersOption and its header choice from
                ' chk_CessAsHeader.
                Try
                    If chk_OthersOption.Checked = True Then
                        SingleCessLedgerOption = "Column"
                        SingleCessLedger = cb_CessLedger.SelectedItem.ToString()
                    ElseIf chk_CessAsHeader.Checked = True Then
                        SingleCessLedgerOption = "Header"
                        SingleCessLedger = cb_CessAmt.SelectedItem.ToString()
                    Else
                        SingleCessLedgerOption = "Manual"
                        SingleCessLedger = txt_CessLedger.Text
                    End If
                    SingleCessAmount = cb_CessAmt.SelectedItem.ToString()
                Catch ex As Exception

                End Try

            Else
                ' Multiple mode leaves every Single variable and single-mode option Nothing, so
                ' those columns are saved as empty strings.
                GSTRateColType = "Multiple"

                ' MultipleTypeTrans records the layout as Rows or Columns. SelectGSTLedgername
                ' then records whether ledgers are Manual or Auto within that layout.
                If rb_MultipleRows.Checked = True Then
                    MultipleTypeTrans = "Rows"
                    If rb_ManualEntry.Checked = True Then
                        SelectGSTLedgername = "Manual"
                        ' Convert.ToString returns an empty string for an unselected combo box
                        ' instead of throwing, so these reads need no Try.
                        MultiRowManualGSTAmount = Convert.ToString(cb_GSTSalesAmt2.SelectedItem)
                        MultiRowManualIGSTAmount = Convert.ToString(cb_IGSTAmt2.SelectedItem)
                        MultiRowManualCGSTAmount = Convert.ToString(cb_CGSTAmt2.SelectedItem)
                        MultiRowManualSGSTAmount = Convert.ToString(cb_SGSTAmt2.SelectedItem)
                        MultiRowManualCessAmount = Convert.ToString(cb_CessAmt2.SelectedItem)
                    Else
                        ' Auto rows mode stores the same amount columns as manual mode. It adds
                        ' the two rate columns and the ledger lists built from the two grids
                        ' below.
                        SelectGSTLedgername = "Auto"
                        MultiRowAutoGSTAmount = Convert.ToString(cb_GSTSalesAmt2.SelectedItem)
                        MultiRowAutoIGSTAmount = Convert.ToString(cb_IGSTAmt2.SelectedItem)
                        MultiRowAutoCGSTAmount = Convert.ToString(cb_CGSTAmt2.SelectedItem)
                        MultiRowAutoSGSTAmount = Convert.ToString(cb_SGSTAmt2.SelectedItem)
                        MultiRowAutoCessAmount = Convert.ToString(cb_CessAmt2.SelectedItem)
                        'splitting the CGST/SGST column
                        MultiRowCGSTSGSTRateCol = Convert.ToString(cb_ColumnToSegragateCGSTSGST.SelectedItem)
                        ' Builds parallel "*"-joined lists with one entry per filled grid row, so
                        ' the n-th entries of the four lists come from the same row. For example,
                        ' rows (Sales 5%, CGST 2.5%, SGST 2.5%) and (Sales 18%, CGST 9%, SGST 9%)
                        ' give "*Sales 5%*Sales 18%" before trimming.
                        For i = 0 To dgv_SegrgatedDataCGSTSGST.Rows.Count - 1
                            If dgv_SegrgatedDataCGSTSGST.Rows(i).IsNewRow Then Continue For
                            ' These three cells are read with Value.ToString. Validation above
                            ' rejects empty ones whenever a CGST or SGST amount column is chosen.
                            ' The cess cell goes through Convert.ToString, so an empty cess cell
                            ' adds an empty entry.
                            MultiRowGSTLedgerNames = MultiRowGSTLedgerNames + "*" + dgv_SegrgatedDataCGSTSGST.Rows(i).Cells("GSTSalesLedger").Value.ToString()
                            MultiRowCGSTLedgerNames = MultiRowCGSTLedgerNames + "*" + dgv_SegrgatedDataCGSTSGST.Rows(i).Cells("CGSTRateLedger").Value.ToString()
                            MultiRowSGSTLedgerNames = MultiRowSGSTLedgerNames + "*" + dgv_SegrgatedDataCGSTSGST.Rows(i).Cells("SGSTRateLedger").Value.ToString()
                            MultiRowCessLedgerNames = MultiRowCessLedgerNames + "*" + Convert.ToString(dgv_SegrgatedDataCGSTSGST.Rows(i).Cells("CessLedger").Value)
                        Next
                        ' Each list starts as Nothing, so the first append leaves a leading "*",
                        ' which TrimStart removes: "*Sales 5%*Sales 18%" becomes "Sales 5%*Sales
                        ' 18%". If(x, "") turns the list from a grid with no filled rows into ""
                        ' before trimming.
                        MultiRowGSTLedgerNames = If(MultiRowGSTLedgerNames, "").TrimStart("*")
                        MultiRowCGSTLedgerNames = If(MultiRowCGSTLedgerNames, "").TrimStart("*")
                        MultiRowSGSTLedgerNames = If(MultiRowSGSTLedgerNames, "").TrimStart("*")
                        MultiRowCessLedgerNames = If(MultiRowCessLedgerNames, "").TrimStart("*")

                        ' The IGST grid is collected the same way in auto rows mode, whether or
                        ' not an IGST amount column is chosen.
                        MultiRowIGSTRateCol = Convert.ToString(cb_ColumnToSegragateIGST.SelectedItem)
                        For i = 0 To dgv_SegrgatedDataIGST.Rows.Count - 1
                            If dgv_SegrgatedDataIGST.Rows(i).IsNewRow Then Continue For
                            MultiRowIGSTGSTLedgerNames = MultiRowIGSTGSTLedgerNames + "*" + dgv_SegrgatedDataIGST.Rows(i).Cells("GSTSalesLedger").Value.ToString()
                            MultiRowIGSTLedgerNames = MultiRowIGSTLedgerNames + "*" + dgv_SegrgatedDataIGST.Rows(i).Cells("IGSTRateLedger").Value.ToString()
                            MultiRowIGSTCessLedgerNames = MultiRowIGSTCessLedgerNames + "*" + Convert.ToString(dgv_SegrgatedDataIGST.Rows(i).Cells("CessLedger").Value)
                        Next
                        MultiRowIGSTGSTLedgerNames = If(MultiRowIGSTGSTLedgerNames, "").TrimStart("*")
                        MultiRowIGSTLedgerNames = If(MultiRowIGSTLedgerNames, "").TrimStart("*")
                        MultiRowIGSTCessLedgerNames = If(MultiRowIGSTCessLedgerNames, "").TrimStart("*")

                    End If

                Else
                    ' Columns mode reads dgv_MutlipleColumnsEntry. Each of its rows names an
                    ' amount type, an amount column and, for auto entry, a ledger. The AmountType
                    ' text decides which list the row joins.
                    MultipleTypeTrans = "Columns"
                    If rb_ManualEntry.Checked = True Then
                        SelectGSTLedgername = "Manual"
                        ' Manual column mode appends only amount column names. No trim follows, so
                        ' each saved list keeps its leading "*" (for example "*Amt5*Amt18"). The
                        ' labels are the grid's AmountType items, as in the auto branch.
                        For i = 0 To dgv_MutlipleColumnsEntry.Rows.Count - 1
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "GST Sales Amt" Then
                                MultiColManualGSTAmount = MultiColManualGSTAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "IGST Amt" Then
                                MultiColManualIGSTAmount = MultiColManualIGSTAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "CGST Amt" Then
                                MultiColManualCGSTAmount = MultiColManualCGSTAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "SGST Amt" Then
                                MultiColManualSGSTAmount = MultiColManualSGSTAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "Cess Amt" Then
                                MultiColManualCessAmount = MultiColManualCessAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If

                        Next
                    Else
                        ' Auto columns mode builds ledger and amount lists in pairs from the same
                        ' row, so the n-th ledger in each ledger list belongs to the n-th column
                        ' in the matching amount list. For example, rows (GST Sales Amt, Sales 5%,
                        ' Amt5) and (GST Sales Amt, Sales 18%, Amt18) give "Sales 5%*Sales 18%"
                        ' and "Amt5*Amt18" after trimming.
                        SelectGSTLedgername = "Auto"
                        For i = 0 To dgv_MutlipleColumnsEntry.Rows.Count - 1
                            ' The type cell is compared with fixed labels, so a row whose type
                            ' matches none of them adds nothing. The & operator treats a Nothing
                            ' list as an empty string, so the first append produces a leading "*".
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "GST Sales Amt" Then
                                MultiColAutoGSTLedgerNames = MultiColAutoGSTLedgerNames & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("LedgerName").Value
                                MultiColAutoGSTAmount = MultiColAutoGSTAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "IGST Amt" Then
                                MultiColAutoIGSTLedgerNames = MultiColAutoIGSTLedgerNames & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("LedgerName").Value
                                MultiColAutoIGSTAmount = MultiColAutoIGSTAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "CGST Amt" Then
                                MultiColAutoCGSTLedgerNames = MultiColAutoCGSTLedgerNames & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("LedgerName").Value
                                MultiColAutoCSGTAmount = MultiColAutoCSGTAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "SGST Amt" Then
                                MultiColAutoSGSTLedgerNames = MultiColAutoSGSTLedgerNames & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("LedgerName").Value
                                MultiColAutoSGSTAmount = MultiColAutoSGSTAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                            If dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountType").Value = "Cess Amt" Then
                                MultiColAutoCessLedgerName = MultiColAutoCessLedgerName & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("LedgerName").Value
                                MultiColAutoCessAmount = MultiColAutoCessAmount & "*" & dgv_MutlipleColumnsEntry.Rows(i).Cells("AmountColumns").Value
                            End If
                        Next
                        ' Trim removes "*" from both ends, which clears the separator left by the
                        ' first append.
                        MultiColAutoGSTLedgerNames = MultiColAutoGSTLedgerNames.Trim("*")
                        MultiColAutoGSTAmount = MultiColAutoGSTAmount.Trim("*")
                        MultiColAutoIGSTLedgerNames = MultiColAutoIGSTLedgerNames.Trim("*")
                        MultiColAutoIGSTAmount = MultiColAutoIGSTAmount.Trim("*")
                        MultiColAutoCGSTLedgerNames = MultiColAutoCGSTLedgerNames.Trim("*")
                        MultiColAutoCSGTAmount = MultiColAutoCSGTAmount.Trim("*")
                        MultiColAutoSGSTLedgerNames = MultiColAutoSGSTLedgerNames.Trim("*")
                        MultiColAutoSGSTAmount = MultiColAutoSGSTAmount.Trim("*")
                        MultiColAutoCessLedgerName = MultiColAutoCessLedgerName.Trim("*")
                        MultiColAutoCessAmount = MultiColAutoCessAmount.Trim("*")
                    End If
                End If
            End If

            ' Party, bill and tax-id columns are optional. Each is read in its own Try, so an
            ' unselected combo box leaves its variable Nothing, saved as empty, without affecting
            ' the others.
            Try
                GSTIN = cb_GSTIN.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                GSTRegType = cb_GSTRegType.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                PlaceOfSupply = cb_PlaceOfSupply.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                SalesRefNo = cb_SalesRefNo.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                TransType = cb_TransType.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                PartyName = cb_PartyName.SelectedItem.ToString()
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
                EnteredBy = cb_EnteredBy.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                GSTIN = cb_GSTIN.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                GSTRegType = cb_GSTRegType.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                Pan = cb_Pan.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                VatTinNo = cb_VatTinNo.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                CSTNo = cb_CSTNo.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                Address1 = cb_Address1.SelectedItem.ToString()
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

            ' Cost centre, bill-wise and inventory columns are read whether or not their detail
            ' checkboxes are on. Validation required them only when the box was checked, so an
            ' unchecked section still saves any columns left selected.
            Try
                CostCategory = cb_Category.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                CostCentre = cb_CostCentre.SelectedItem.ToString()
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
                BillType = cb_BillType.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                BillRefName = cb_RefName.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                CreditPeriod = cb_CreditPeriod.SelectedItem.ToString()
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
                ItemName = cb_ItemName.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                Ledger = cb_LedgerItem.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                UOM = cb_UOM.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                Rate = cb_Rate.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                Quantity = cb_Qty.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            Try
                Godown = cb_Godown.SelectedItem.ToString()
            Catch ex As Exception

            End Try

            ' The database sits under the machine-wide common application data folder, in
            ' WINCER\T_CAAT. That folder's base path is assigned to pfFolderPath.
            pfFolderPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            Dim strFolderName11 As String
            strFolderName11 = pfFolderPath & "\WINCER\T_CAAT"
            Dim catalog As New ADOX.Catalog
            ' Opens the Access file E2TDB.mdb in that folder through the Microsoft ACE OLE DB 12.0
            ' provider, which must be installed for Open to succeed.
            Dim connectionString1 As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & strFolderName11 & "\E2TDB.mdb;Jet OLEDB:Database Password=;"
            Dim OleConnection1 As New OleDbConnection(connectionString1)
            ' If Open throws, no transaction exists yet, and the outer catch reports the failure.
            OleConnection1.Open()
            ' Both commands below take tx1. OLE DB requires this for any command on a connection
            ' that has a pending transaction.
            Dim tx1 As OleDbTransaction = OleConnection1.BeginTransaction()
            Try
                Dim strQuery As String = Nothing
                ' Saving replaces the whole mapping for this company. Its existing row is deleted
                ' and one new row is inserted, so CompanyName acts as the key of
                ' SalesAndPurchaseConfiguration. Both run in one transaction, so a failed insert
                ' keeps the existing row.
                strQuery = "Delete from [SalesAndPurchaseConfiguration] where CompanyName = ?"
                ' If the delete throws, this catch swallows the error and the insert below still
                ' runs in the same transaction.
                Dim command3 As OleDbCommand = New OleDbCommand(strQuery, OleConnection1, tx1)
                ' OLE DB binds parameters by position, not by name, so the @CompanyName label is
                ' only descriptive. If(CompanyName, "") passes an empty string instead of Nothing.
                command3.Parameters.AddWithValue("@CompanyName", If(CompanyName, ""))
                command3.ExecuteNonQuery()
                command3.Cancel()
            Catch ex As Exception

            End Try
            Try

                Dim strQuery As String = Nothing

                ' This array's order must match the column list in the insert text, because each
                ' value fills the next "?" in turn. Some variable names differ from their columns:
                ' strDate goes to VchDate, SingleGSTAmount to SingleGSTAmountCol and Ledger to
                ' ItemLedger. Match them by position, not by name.
                Dim insertValues As String() = {Function_Type, CompanyName, strDate, strVchType, VchNumber, strLedgerName, GSTRateColType, SingleGSTLedger, SingleGSTAmount, SingleIGSTLedger, SingleIGSTAmount, SingleCGSTLedger, SingleCGSTAmount, SingleSGSTLedger, SingleSGSTAmount, SingleCessLedger, SingleCessAmount, MultipleTypeTrans, SelectGSTLedgername, MultiRowManualGSTAmount, MultiRowManualIGSTAmount, MultiRowManualCGSTAmount, MultiRowManualSGSTAmount, MultiRowManualCessAmount, MultiRowAutoGSTAmount, MultiRowAutoIGSTAmount, MultiRowAutoCGSTAmount, MultiRowAutoSGSTAmount, MultiRowAutoCessAmount, MultiRowCGSTSGSTRateCol, MultiRowGSTLedgerNames, MultiRowCGSTLedgerNames, MultiRowSGSTLedgerNames, MultiRowCessLedgerNames, MultiRowIGSTRateCol, MultiRowIGSTGSTLedgerNames, MultiRowIGSTLedgerNames, MultiRowIGSTCessLedgerNames, MultiColManualGSTAmount, MultiColManualIGSTAmount, MultiColManualCGSTAmount, MultiColManualSGSTAmount, MultiColManualCessAmount, MultiColAutoGSTLedgerNames, MultiColAutoGSTAmount, MultiColAutoIGSTLedgerNames, MultiColAutoIGSTAmount, MultiColAutoCGSTLedgerNames, MultiColAutoCSGTAmount, MultiColAutoSGSTLedgerNames, MultiColAutoSGSTAmount, MultiColAutoCessLedgerName, MultiColAutoCessAmount, GSTIN, GSTRegType, PlaceOfSupply, SalesRefNo, TransType, PartyName, BuyerName, BillDueDate, EnteredBy, Pan, VatTinNo, CSTNo, Address1, Country, StateName, CostCategory, CostCentre, CCDebit, CCCredit, BillType, BillRefName, CreditPeriod, BWDebit, BWCredit, ItemName, Rate, Quantity, Ledger, UOM, Godown, SingleGSTLedgerOption, SingleIGSTLedgerOption, SingleCGSTLedgerOption, SingleSGSTLedgerOption, SingleCessLedgerOption}

                ' The number of placeholders comes from the array length, so a new setting needs
                ' its value and its column added at the same position. A count mismatch makes the
                ' insert throw and roll back. A shifted position stores values under the wrong
                ' columns.
                strQuery = "Insert Into [SalesAndPurchaseConfiguration] (FunctionType ,CompanyName ,VchDate , VoucherType ,VoucherNumber ,Ledgername ,GSTRateColType ,SingleGSTLedger ,SingleGSTAmountCol ,SingleIGSTLedger,SingleIGSTAmount ,SingleCGSTLedger ,SingleCGSTAmount ,SingleSGSTLedger ,SingleSGSTAmount ,SingleCessLedger ,SingleCessAmount ,MultipleTypeTrans ,SelectGSTLedgerName ,MultiRowManualGSTAmount ,MultiRowManualIGSTAmount ,MultiRowManualCGSTAmount ,MultiRowManualSGSTAmount ,MultiRowManualCessAmount ,MultiRowAutoGSTAmount ,MultiRowAutoIGSTAmount ,MultiRowAutoCGSTAmount ,MultiRowAutoSGSTAmount ,MultiRowAutoCessAmount ,MultiRowCGSTSGSTRateCol ,MultiRowGSTLedgerNames ,MultiRowCGSTLedgerNames ,MultiRowSGSTLedgerNames ,MultiRowCessLedgerNames ,MultiRowIGSTRateCol ,MultiRowIGSTGSTLedgerNames ,MultiRowIGSTLedgerNames ,MultiRowIGSTCessLedgerNames ,MultiColManualGSTAmount ,MultiColManualIGSTAmount ,MultiColManualCGSTAmount ,MultiColManualSGSTAmount,MultiColManualCessAmount ,MultiColAutoGSTLedgerNames ,MultiColAutoGSTAmount ,MultiColAutoIGSTLedgerNames ,MultiColAutoIGSTAmount ,MultiColAutoCGSTLedgerNames ,MultiColAutoCSGTAmount ,MultiColAutoSGSTLedgerNames ,MultiColAutoSGSTAmount ,MultiColAutoCessLedgerName ,MultiColAutoCessAmount ,GSTIN ,GSTRegType ,PlaceOfSupply ,SalesRefNo,TransType,PartyName,BuyerName,BillDueDate,EnteredBy,Pan,VatTinNo,CSTNo,Address1,Country,StateName,CostCategory,CostCentre,CCDebit,CCCredit,BillType,BillRefName,CreditPeriod,BWDebit,BWCredit ,ItemName,Rate,Quantity,ItemLedger,UOM,Godown,SingleGSTLedgerOption,SingleIGSTLedgerOption,SingleCGSTLedgerOption,SingleSGSTLedgerOption,SingleCessLedgerOption) Values (" & String.Join(",", Enumerable.Repeat("?", insertValues.Length)) & ")"
                Dim command2 As OleDbCommand = New OleDbCommand(strQuery, OleConnection1, tx1)
                ' Every value is a string, and Nothing becomes "", so unused settings are written
                ' as empty text rather than database nulls.
                For Each insertValue As String In insertValues
                    command2.Parameters.AddWithValue("?", If(insertValue, ""))
                Next
                command2.ExecuteNonQuery()
                command2.Cancel()
                ' Commit is reached only after the insert returns, and only then is the success
                ' message shown.
                tx1.Commit()
                MessageBox.Show("Configuration has been saved.")
            Catch ex As Exception
                MessageBox.Show("Could not save configuration. Please check selected fields.")
                ' Reached for any exception from building or running the insert, or from Commit
                ' itself.
                tx1.Rollback()
            Finally
                ' Runs on both the commit and the rollback paths, so the connection is closed
                ' either way.
                OleConnection1.Close()

            End Try
        Catch ex As Exception
            ' Catches failures outside the inner handlers. Examples are the database file being
            ' unavailable when the connection opens, or an exception while the multi-mode lists
            ' are being collected.
            MessageBox.Show("Could not save configuration. Please check selected fields.")
        End Try

    End Sub


End Class
