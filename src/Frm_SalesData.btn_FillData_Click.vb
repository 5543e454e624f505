' Handles the fill-data click on the sales form. It checks the column and ledger mappings chosen
' on the form, gathers the chosen source columns into the shared bracketed list selflds, and then
' converts the active worksheet or worksheets into dgv_SalesData through one of several conversion
' routines picked by the radio buttons. The checks run in a fixed order, and the first one that
' fails ends the click, with either a message box or an ErrorProvider1 icon. On success it
' computes statistics, sets the sales-type flags, writes an audit-trail entry and shows the result
' and statistics tabs.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    'Purpose                           :    To fill the data based on the user requirement to segregate GST sales data.
    Private Sub btn_FillData_Click(sender As Object, e As EventArgs) Handles btn_FillData.Click
        'This is to reset the global variable to any empty tables.
        selflds = Nothing
        ' The round-off step runs before ErrorProvider1 is cleared, so a round-off problem is
        ' reported only by message box and never by an icon.
        Try
            ' A ticked round-off with a blank or non-numeric value stops the click. Any exception
            ' from RoundingOff is swallowed, and validation continues.
            If Chk_RoundOff.Checked = True Then
                ' IsNumeric returns False for empty text too, so a ticked box with nothing typed
                ' stops here as well as one holding letters.
                If Not IsNumeric(Txt_RoundOff.Text) Then
                    MessageBox.Show("Please enter round-off decimal value.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    ' The trimmed text goes into the shared RoundOff_Decimal before RoundingOff is
                    ' called, so RoundingOff runs with the value from this click. For example, " 2
                    ' " is stored as "2".
                    RoundOff_Decimal = Trim(Txt_RoundOff.Text)
                    RoundingOff()
                End If
            End If
        Catch ex As Exception

        End Try
        ' Removes every icon left by an earlier click, so any icon set below belongs to this
        ' attempt only.
        ErrorProvider1.Clear()
        'Code updated on 01-Oct-20:1.0.3.0 to show the error while selecting the columns which were not selected.---starts here
        'Code updated to avoid the duplicate columns need to be selected for IGST,CGST,SGST and Cess Column names--starts here
        'To check duplicate columns selected for amount
        Try
            ' Collects the amount columns already taken, in the order they are checked, so a
            ' column picked in two amount boxes is reported on the later box. Each box has its own
            ' Try. When a box has no selection, SelectedItem.ToString throws, the exception is
            ' swallowed, and that box is skipped. Example: cb_CrAmt = "Amount" and cb_IGSTAmt =
            ' "Amount" sets the icon on cb_IGSTAmt and ends the click.
            Dim CheckingDuplicate As New ArrayList
            Try
                Dim Val0 As String
                Val0 = cb_CrAmt.SelectedItem.ToString()
                ' The list is still empty at this point, so this test cannot match; cb_CrAmt only
                ' seeds the list for the boxes that follow.
                If CheckingDuplicate.Contains((Val0)) = True Then
                    ErrorProvider1.SetError(cb_CrAmt, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_CrAmt.SelectedItem.ToString())
                End If
            Catch ex As Exception

            End Try
            Try
                Dim Val1 As String
                Val1 = cb_IGSTAmt.SelectedItem.ToString()
                ' The placeholder is left out of the duplicate test, so several boxes left at
                ' "----Select the column----" do not clash with each other. The Else branch still
                ' adds the placeholder text to the list.
                If Val1 <> "----Select the column----" AndAlso CheckingDuplicate.Contains((Val1)) = True Then
                    ErrorProvider1.SetError(cb_IGSTAmt, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_IGSTAmt.SelectedItem.ToString())
                End If
            Catch ex As Exception

            End Try
            ' CGST follows the same test and is compared against the sales and IGST columns
            ' already collected.
            Try
                Dim Val2 As String
                Val2 = cb_CGSTAmt.SelectedItem.ToString()
                If Val2 <> "----Select the column----" AndAlso CheckingDuplicate.Contains((Val2)) = True Then
                    ErrorProvider1.SetError(cb_CGSTAmt, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_CGSTAmt.SelectedItem.ToString())
                End If
            Catch ex As Exception

            End Try
            Try
                Dim Val3 As String
                Val3 = cb_SGSTAmt.SelectedItem.ToString()
                If Val3 <> "----Select the column----" AndAlso CheckingDuplicate.Contains((Val3)) = True Then
                    ErrorProvider1.SetError(cb_SGSTAmt, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_SGSTAmt.SelectedItem.ToString())
                End If
            Catch ex As Exception

            End Try
            ' Cess is compared against every amount column accepted before it.
            Try
                Dim Val4 As String
                Val4 = cb_CessAmt.SelectedItem.ToString()
                If Val4 <> "----Select the column----" AndAlso CheckingDuplicate.Contains((Val4)) = True Then
                    ErrorProvider1.SetError(cb_CessAmt, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_CessAmt.SelectedItem.ToString())
                End If
            Catch ex As Exception

            End Try
            ' The discount and round-off amount columns join the same list, so neither may reuse a
            ' sales or tax amount column already chosen.
            Try
                Dim Val4 As String
                Val4 = cb_discountAmt.SelectedItem.ToString()
                If Val4 <> "----Select the column----" AndAlso CheckingDuplicate.Contains((Val4)) = True Then
                    ErrorProvider1.SetError(cb_discountAmt, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_discountAmt.SelectedItem.ToString())
                End If
            Catch ex As Exception

            End Try
            Try
                Dim Val4 As String
                Val4 = cb_roundoffAmt.SelectedItem.ToString()
                If Val4 <> "----Select the column----" AndAlso CheckingDuplicate.Contains((Val4)) = True Then
                    ErrorProvider1.SetError(cb_roundoffAmt, "Selected specific amount column for ledgernames already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_roundoffAmt.SelectedItem.ToString())
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        'To check duplicate columns selected for headers
        Try
            ' Starts a separate list for ledger names, so a ledger name that equals an amount
            ' column name is not a duplicate. Each combo is read through SelectedItem first. When
            ' no list item is selected because the name was typed, ToString throws, and the Catch
            ' falls back to the typed Text.
            Dim CheckingDuplicate As New ArrayList
            Try
                Dim Val0 As String
                Val0 = cb_GSTSales.SelectedItem.ToString()
                ' No placeholder exclusion applies here, unlike the amount-column checks.
                If CheckingDuplicate.Contains((Val0)) = True Then
                    ErrorProvider1.SetError(cb_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_GSTSales.SelectedItem.ToString())
                End If
            Catch ex As Exception
                ' Handles a typed ledger name. Example: cb_GSTSales typed as "Sales" is added
                ' here, and cb_IGSTLedger typed as "Sales" later matches it, which sets the icon
                ' on cb_IGSTLedger and ends the click. Exit Sub inside this Catch ends the whole
                ' method as well.
                Dim val1 As String
                val1 = cb_GSTSales.Text
                If CheckingDuplicate.Contains(val1) = True Then
                    ErrorProvider1.SetError(cb_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ' The blank test trims, so a name of only spaces counts as empty and is not
                    ' added. The duplicate test above compares untrimmed text, so "Sales" and
                    ' "Sales " are treated as different names.
                    If Trim(cb_GSTSales.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(cb_GSTSales.Text)
                    End If
                End If
            End Try
            ' The IGST, CGST, SGST, cess, discount and round-off ledger combos repeat the same
            ' select-then-typed pattern. Each is compared with every name accepted before it.
            Try
                Dim Val1 As String
                Val1 = cb_IGSTLedger.SelectedItem.ToString()
                ' A name chosen from the list is added even when it is blank; only the typed-text
                ' path skips blanks.
                If CheckingDuplicate.Contains((Val1)) = True Then
                    ErrorProvider1.SetError(cb_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_IGSTLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim val2 As String
                val2 = cb_IGSTLedger.Text
                If CheckingDuplicate.Contains(val2) = True Then
                    ErrorProvider1.SetError(cb_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_IGSTLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(cb_IGSTLedger.Text)
                    End If
                End If
            End Try
            Try
                Dim Val2 As String
                Val2 = cb_CGSTLedger.SelectedItem.ToString()
                If CheckingDuplicate.Contains((Val2)) = True Then
                    ErrorProvider1.SetError(cb_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_CGSTLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim val3 As String
                val3 = cb_CGSTLedger.Text
                If CheckingDuplicate.Contains(val3) = True Then
                    ErrorProvider1.SetError(cb_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_CGSTLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(cb_CGSTLedger.Text)
                    End If
                End If
            End Try
            ' SGST is compared against the sales, IGST and CGST ledger names gathered above.
            Try
                Dim Val3 As String
                Val3 = cb_SGSTLedger.SelectedItem.ToString()
                If CheckingDuplicate.Contains((Val3)) = True Then
                    ErrorProvider1.SetError(cb_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_SGSTLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim val4 As String
                val4 = cb_SGSTLedger.Text
                If CheckingDuplicate.Contains(val4) = True Then
                    ErrorProvider1.SetError(cb_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_SGSTLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(cb_SGSTLedger.Text)
                    End If
                End If
            End Try
            Try
                Dim Val3 As String
                Val3 = cb_CessLedger.SelectedItem.ToString()
                If CheckingDuplicate.Contains((Val3)) = True Then
                    ErrorProvider1.SetError(cb_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_CessLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim val4 As String
                val4 = cb_CessLedger.Text
                If CheckingDuplicate.Contains(val4) = True Then
                    ErrorProvider1.SetError(cb_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_CessLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(cb_CessLedger.Text)
                    End If
                End If
            End Try
            Try
                Dim Val3 As String
                Val3 = cb_discountLedger.SelectedItem.ToString()
                If CheckingDuplicate.Contains((Val3)) = True Then
                    ErrorProvider1.SetError(cb_discountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_discountLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim val4 As String
                val4 = cb_discountLedger.Text
                If CheckingDuplicate.Contains(val4) = True Then
                    ErrorProvider1.SetError(cb_discountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_discountLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(cb_discountLedger.Text)
                    End If
                End If
            End Try
            ' The round-off ledger is the last combo compared, so it is checked against all the
            ' ledger names before it.
            Try
                Dim Val3 As String
                Val3 = cb_roundoffLedger.SelectedItem.ToString()
                If CheckingDuplicate.Contains((Val3)) = True Then
                    ErrorProvider1.SetError(cb_roundoffLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    CheckingDuplicate.Add(cb_roundoffLedger.SelectedItem.ToString())
                End If
            Catch ex As Exception
                Dim val4 As String
                val4 = cb_roundoffLedger.Text
                If CheckingDuplicate.Contains(val4) = True Then
                    ErrorProvider1.SetError(cb_roundoffLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(cb_roundoffLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(cb_roundoffLedger.Text)
                    End If
                End If
            End Try
        Catch ex As Exception

        End Try
        ' A third, independent list checks the six ledger text boxes. These boxes are read here
        ' before the single-transaction branch below copies the combo text into them, so their
        ' contents are compared as they stand at the click.
        Try
            Dim CheckingDuplicate As New ArrayList
            Try
                ' ArrayList.Contains uses String equality, so the comparison is exact and
                ' case-sensitive: "Sales" and "sales" are not duplicates.
                If CheckingDuplicate.Contains((txt_GSTSales.Text)) = True Then
                    ErrorProvider1.SetError(txt_GSTSales, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    ' A blank box is neither a duplicate nor added, so leaving several text boxes
                    ' empty is accepted.
                    If Trim(txt_GSTSales.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(txt_GSTSales.Text)
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If CheckingDuplicate.Contains((txt_IGSTLedger.Text)) = True Then
                    ErrorProvider1.SetError(txt_IGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_IGSTLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(txt_IGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If CheckingDuplicate.Contains((txt_CGSTLedger.Text)) = True Then
                    ErrorProvider1.SetError(txt_CGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_CGSTLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(txt_CGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If CheckingDuplicate.Contains((txt_SGSTLedger.Text)) = True Then
                    ErrorProvider1.SetError(txt_SGSTLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_SGSTLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(txt_SGSTLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If CheckingDuplicate.Contains((txt_CessLedger.Text)) = True Then
                    ErrorProvider1.SetError(txt_CessLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_CessLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(txt_CessLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try
            Try
                If CheckingDuplicate.Contains((txt_DiscountLedger.Text)) = True Then
                    ErrorProvider1.SetError(txt_DiscountLedger, "Selected ledgernames as per tally already exist")
                    Exit Sub
                Else
                    If Trim(txt_DiscountLedger.Text) = "" Then

                    Else
                        CheckingDuplicate.Add(txt_DiscountLedger.Text)
                    End If
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        'Code updated on 01-Oct-20:1.0.3.0 to show the error while selecting the columns which were not selected.---ends here
        'Code updated to avoid the duplicate columns need to be selected for IGST,CGST,SGST and Cess Column names--ends here
        ErrorProvider1.Clear()
        ' Ordered list of source column names; its order becomes the column order of selflds.
        ' Required columns are added first and optional ones later, so the date, voucher type,
        ' voucher number and ledger name columns lead whenever each is used.
        Dim SelFldList As New ArrayList
        ' Any exception from here to the end of the method hides the progress bar and is shown in a message.
        Try

            ' A blank browse path stops the click only in the bank-statement import mode.
            If rb_ImportBankStatement.Checked = True Then
                If txt_BrowsePath.Text = "" Then
                    MessageBox.Show("Please import the file to convert the data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                End If
            End If

            ' The company name is required in every mode; it is recorded later as ALgReFirstFld in
            ' the audit trail.
            If txt_CompanyName.Text = "" Then
                MessageBox.Show("Please enter/select the company name.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TabControl1.SelectedTab = Input
                Exit Sub
            End If

            ' With RB_Date checked, no date column is required or added, so the list then starts
            ' with the voucher type or voucher number column.
            If RB_Date_ColumnName.Checked = True Then ' Date Available
                ' An unset combo and one left at the placeholder are treated alike. The same
                ' two-part test guards every required column below.
                If cb_SelectDate.SelectedItem = Nothing Or cb_SelectDate.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the date column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TabControl1.SelectedTab = Input
                    Exit Sub
                Else
                    SelFldList.Add(cb_SelectDate.SelectedItem.ToString)
                End If
            ElseIf RB_Date.Checked = True Then

            End If

            ' The voucher type comes either from a value in Cbo_Conect2TallyVchType, which adds
            ' nothing to SelFldList, or from a sheet column chosen in cb_VchType, which is added.
            If RB_VoucherType.Checked = True Then
                If Cbo_Conect2TallyVchType.Text = Nothing Or Cbo_Conect2TallyVchType.Text = "" Then
                    MessageBox.Show("Please enter the voucher Type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TabControl1.SelectedTab = Input
                    Exit Sub
                End If
            ElseIf RB_VoucherType_Column.Checked = True Then
                If cb_VchType.SelectedItem = Nothing Or cb_VchType.SelectedItem = "----Select the column----" Then
                    MessageBox.Show("Please select the voucher Type column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    TabControl1.SelectedTab = Input
                    Exit Sub
                Else
                    SelFldList.Add(cb_VchType.SelectedItem.ToString)
                End If
            End If

            ' The voucher number and ledger name columns are required in every mode, so SelFldList
            ' always holds at least two names when the single-transaction branch joins it.
            If cb_VchNumber.SelectedItem = Nothing Or cb_VchNumber.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the voucher number Column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TabControl1.SelectedTab = Input
                Exit Sub
            Else
                SelFldList.Add(cb_VchNumber.SelectedItem.ToString)
            End If

            If cb_LedgerName.SelectedItem = Nothing Or cb_LedgerName.SelectedItem = "----Select the column----" Then
                MessageBox.Show("Please select the Ledger Name Column.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                TabControl1.SelectedTab = Input
                Exit Sub
            Else
                SelFldList.Add(cb_LedgerName.SelectedItem.ToString)
            End If

            ' The narration columns are optional. The Try ignores any error from reading the
            ' combo, so an unset combo simply adds nothing.
            Try
                If cb_Narration.SelectedItem <> Nothing Then
                    SelFldList.Add(cb_Narration.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try
            Try
                If Cbo_LedgerWiseNarration.SelectedItem <> Nothing Then
                    SelFldList.Add(Cbo_LedgerWiseNarration.SelectedItem.ToString)
                End If
            Catch ex As Exception

            End Try


            'Added on 15-Sep-2020: v1.0.1.2
            'It is used to add the Cost category,Centre details in the list to display in form view and grid view.
            If chk_CostCentreDetails.Checked = True Then
                ' When the box is ticked, having none of the four columns chosen gives a message
                ' box. Having some but not all chosen puts an icon on the first missing combo.
                ' Either way the click stops. Example: category and cost centre chosen but debit
                ' and credit not sets the icon on cb_CCDebit only. These checks run in every mode,
                ' but the columns are added to SelFldList only in single-transaction mode.
                If (cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----") And (cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----") And (cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----") And (cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----") Then
                    MessageBox.Show("Please provide additional details as selected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Else
                    If cb_Category.SelectedItem = Nothing Or cb_Category.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_Category, "Select the Cost Category column name.")
                        Exit Sub
                    End If
                    If cb_CostCentre.SelectedItem = Nothing Or cb_CostCentre.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_CostCentre, "Select the Cost Centre column name.")
                        Exit Sub
                    End If
                    If cb_CCDebit.SelectedItem = Nothing Or cb_CCDebit.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_CCDebit, "Select the Cost Centre Debit column name.")
                        Exit Sub
                    End If
                    If cb_CCCredit.SelectedItem = Nothing Or cb_CCCredit.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_CCCredit, "Select the Cost Centre Credit column name.")
                        Exit Sub
                    End If
                End If
            End If

            ' Bill-wise details follow the same rule as the cost-centre block across five columns:
            ' a message box when none is chosen, otherwise an icon on the first one missing.
            If ch_BillWiseDetails.Checked = True Then
                If (cb_BillType.SelectedItem = Nothing Or cb_BillType.SelectedItem = "----Select the column----") And (cb_RefName.SelectedItem = Nothing Or cb_RefName.SelectedItem = "----Select the column----") And (cb_BWDebit.SelectedItem = Nothing Or cb_BWDebit.SelectedItem = "----Select the column----") And (cb_BWCredit.SelectedItem = Nothing Or cb_BWCredit.SelectedItem = "----Select the column----") And (cb_CreditPeriod.SelectedItem = Nothing Or cb_CreditPeriod.SelectedItem = "----Select the column----") Then
                    MessageBox.Show("Please provide additional details as selected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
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
            End If

            If chk_InventoryDetails.Checked = True Then
                ' OrElse tests for Nothing before ToString is called, so an unset combo is caught
                ' without ToString running on it. The per-column tests below use the same rule as
                ' the other detail blocks.
                If (cb_ItemName.SelectedItem = Nothing OrElse cb_ItemName.SelectedItem.ToString = "----Select the column----") And (cb_Qty.SelectedItem = Nothing OrElse cb_Qty.SelectedItem.ToString = "----Select the column----") And (cb_UOM.SelectedItem = Nothing OrElse cb_UOM.SelectedItem.ToString = "----Select the column----") And (cb_Rate.SelectedItem = Nothing OrElse cb_Rate.SelectedItem.ToString = "----Select the column----") And (cb_LedgerItem.SelectedItem = Nothing OrElse cb_LedgerItem.SelectedItem.ToString = "----Select the column----") Then
                    MessageBox.Show("Please provide additional details as selected.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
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
                    ' cb_Godown is not part of this rule; the godown column is added later only if
                    ' it is chosen.
                    If cb_LedgerItem.SelectedItem = Nothing Or cb_LedgerItem.SelectedItem = "----Select the column----" Then
                        ErrorProvider1.SetError(cb_LedgerItem, "Select the Ledger for the item column name.")
                        Exit Sub
                    End If
                End If
            End If

            ' The result and statistics tabs are removed before conversion and added back only
            ' after data is found. Any exit from this point on leaves them hidden until a later
            ' click succeeds.
            Try
                TabControl1.TabPages.Remove(TabPage2)
                TabControl1.TabPages.Remove(tab_Statistics)
            Catch ex As Exception

            End Try
            ' The sheet name is captured before any conversion changes the active sheet; it is
            ' recorded later as the audit-trail sheet name.
            Dim CurrentSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            Dim EXTN_ActivesheetSheetName As String = Nothing
            ' Single-transaction mode builds selflds from SelFldList and converts one or several
            ' sheets. The else branch does not build selflds, so it stays Nothing after the reset
            ' at the top of the method.
            If rb_SingleTrans.Checked = True Then

                ' When the sales ledger is treated as a header, no ledger name is required.
                ' Otherwise the combo text, chosen or typed, is copied into txt_GSTSales and must
                ' not be blank.
                If chk_GSTSalesasHeader.Checked = True Then
                Else
                    Try
                        ' Copying happens only when the combo has text, so an empty combo leaves
                        ' any earlier value in txt_GSTSales in place.
                        If cb_GSTSales.Text <> Nothing Then
                            txt_GSTSales.Text = cb_GSTSales.Text
                        End If
                    Catch ex As Exception

                    End Try
                    ' In a Visual Basic string comparison "" equals Nothing, so an empty text box
                    ' fails this test.
                    If txt_GSTSales.Text = Nothing Then
                        ErrorProvider1.SetError(txt_GSTSales, "Please select the GST Ledger.")
                        TabControl1.SelectedTab = TabPage3
                        Exit Sub
                    End If
                End If

                ' The sales amount column is required in every single-transaction run, whether or
                ' not the sales ledger is a header.
                If cb_CrAmt.SelectedItem = Nothing Or cb_CrAmt.SelectedItem = "----Select the column----" Then
                    ErrorProvider1.SetError(cb_CrAmt, "Please select the GST sales amount.")
                    TabControl1.SelectedTab = TabPage3
                    Exit Sub
                Else
                    If cb_CrAmt.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_CrAmt.SelectedItem.ToString)
                    End If
                End If

                ' IGST pairing rule: the ledger and the amount column must be both set or both
                ' unset. Example: ledger "IGST Output" with the amount left at the placeholder
                ' sets the icon on cb_IGSTAmt, while an amount column with a blank ledger sets it
                ' on txt_IGSTLedger.
                If chk_IGSTAsLedger.Checked = True Then
                Else
                    Try
                        If cb_IGSTLedger.Text <> Nothing Then
                            txt_IGSTLedger.Text = cb_IGSTLedger.Text
                        End If
                    Catch ex As Exception

                    End Try
                    ' This test is skipped when chk_IGSTAsLedger is ticked, so a chosen amount
                    ' then needs no ledger name.
                    If txt_IGSTLedger.Text = Nothing And (cb_IGSTAmt.SelectedItem <> Nothing And cb_IGSTAmt.SelectedItem <> "----Select the column----") Then
                        ErrorProvider1.SetError(txt_IGSTLedger, "Please select the IGST Ledger.")
                        TabControl1.SelectedTab = TabPage3
                        Exit Sub
                    End If
                End If

                ' This half of the pairing rule runs whether or not the box is ticked, so any name
                ' already in txt_IGSTLedger still demands an amount column.
                If txt_IGSTLedger.Text <> Nothing And (cb_IGSTAmt.SelectedItem = Nothing Or cb_IGSTAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_IGSTAmt, "Please select the IGST Amount.")
                    TabControl1.SelectedTab = TabPage3
                    Exit Sub
                Else
                    ' Only a real column is added, so each unset tax amount shortens selflds by
                    ' one entry.
                    If cb_IGSTAmt.SelectedItem <> Nothing AndAlso cb_IGSTAmt.SelectedItem.ToString <> "----Select the column----" Then
                        SelFldList.Add(cb_IGSTAmt.SelectedItem.ToString)
                    End If
                End If

                ' CGST, SGST, cess, discount and round-off below follow the same ledger-and-amount
                ' pairing as IGST, each with its own checkbox that waives the ledger requirement.
                If chk_CGSTasHeader.Checked = True Then
                Else
                    Try
                        If cb_CGSTLedger.Text <> Nothing Then
                            txt_CGSTLedger.Text = cb_CGSTLedger.Text
                        End If
                    Catch ex As Exception

                    End Try
                    If txt_CGSTLedger.Text = Nothing And (cb_CGSTAmt.SelectedItem <> Nothing And cb_CGSTAmt.SelectedItem <> "----Select the column----") Then
                        ErrorProvider1.SetError(txt_CGSTLedger, "Please select the CGST Ledger.")
                        TabControl1.SelectedTab = TabPage3
                        Exit Sub
                    End If
                End If

                ' Example: CGST ledger text present with cb_CGSTAmt unset sets the icon on
                ' cb_CGSTAmt and switches to TabPage3 so the icon is visible.
                If txt_CGSTLedger.Text <> Nothing And (cb_CGSTAmt.SelectedItem = Nothing Or cb_CGSTAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_CGSTAmt, "Please select the CGST Amount.")
                    TabControl1.SelectedTab = TabPage3
                    Exit Sub
                Else
                    If cb_CGSTAmt.SelectedItem <> Nothing AndAlso cb_CGSTAmt.SelectedItem.ToString <> "----Select the column----" Then
                        SelFldList.Add(cb_CGSTAmt.SelectedItem.ToString)
                    End If
                End If

                If chk_SGSTAsLedger.Checked = True Then
                Else
                    Try
                        If cb_SGSTLedger.Text <> Nothing Then
                            txt_SGSTLedger.Text = cb_SGSTLedger.Text
                        End If
                    Catch ex As Exception

                    End Try
                    If txt_SGSTLedger.Text = Nothing And (cb_SGSTAmt.SelectedItem <> Nothing And cb_SGSTAmt.SelectedItem <> "----Select the column----") Then
                        ErrorProvider1.SetError(txt_SGSTLedger, "Please select the SGST Ledger.")
                        TabControl1.SelectedTab = TabPage3
                        Exit Sub
                    End If
                End If

                If txt_SGSTLedger.Text <> Nothing And (cb_SGSTAmt.SelectedItem = Nothing Or cb_SGSTAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_SGSTAmt, "Please select the SGST Amount.")
                    TabControl1.SelectedTab = TabPage3
                    Exit Sub
                Else
                    If cb_SGSTAmt.SelectedItem <> Nothing AndAlso cb_SGSTAmt.SelectedItem.ToString <> "----Select the column----" Then
                        SelFldList.Add(cb_SGSTAmt.SelectedItem.ToString)
                    End If
                End If


                ' The cess pair is checked after SGST, so when both are incomplete only the SGST
                ' icon appears on this click.
                If chk_CessAsHeader.Checked = True Then
                Else
                    Try
                        If cb_CessLedger.Text <> Nothing Then
                            txt_CessLedger.Text = cb_CessLedger.Text
                        End If
                    Catch ex As Exception

                    End Try
                    If txt_CessLedger.Text = Nothing And (cb_CessAmt.SelectedItem <> Nothing And cb_CessAmt.SelectedItem <> "----Select the column----") Then
                        ErrorProvider1.SetError(txt_CessLedger, "Please select the Cess Ledger.")
                        TabControl1.SelectedTab = TabPage3
                        Exit Sub
                    End If
                End If

                If txt_CessLedger.Text <> Nothing And (cb_CessAmt.SelectedItem = Nothing Or cb_CessAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_CessAmt, "Please select the Cess Amount.")
                    TabControl1.SelectedTab = TabPage3
                    Exit Sub
                Else
                    If cb_CessAmt.SelectedItem <> Nothing AndAlso cb_CessAmt.SelectedItem.ToString <> "----Select the column----" Then
                        SelFldList.Add(cb_CessAmt.SelectedItem.ToString)
                    End If
                End If

                ' The discount pair uses txt_DiscountLedger, the same box compared in the text-box
                ' duplicate check above.
                If chk_discountAsHeader.Checked = True Then
                Else
                    Try
                        If cb_discountLedger.Text <> Nothing Then
                            txt_DiscountLedger.Text = cb_discountLedger.Text
                        End If
                    Catch ex As Exception

                    End Try
                    If txt_DiscountLedger.Text = Nothing And (cb_discountAmt.SelectedItem <> Nothing And cb_discountAmt.SelectedItem <> "----Select the column----") Then
                        ErrorProvider1.SetError(txt_DiscountLedger, "Please select the Discount Ledger.")
                        TabControl1.SelectedTab = TabPage3
                        Exit Sub
                    End If
                End If

                If txt_DiscountLedger.Text <> Nothing And (cb_discountAmt.SelectedItem = Nothing Or cb_discountAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_discountAmt, "Please select the Discount Amount.")
                    TabControl1.SelectedTab = TabPage3
                    Exit Sub
                Else
                    If cb_discountAmt.SelectedItem <> Nothing AndAlso cb_discountAmt.SelectedItem.ToString <> "----Select the column----" Then
                        SelFldList.Add(cb_discountAmt.SelectedItem.ToString)
                    End If
                End If

                ' The round-off pair copies into txt_RoundOffLedger and follows the same rule.
                If chk_roundoffAsHeader.Checked = True Then
                Else
                    Try
                        If cb_roundoffLedger.Text <> Nothing Then
                            txt_RoundOffLedger.Text = cb_roundoffLedger.Text
                        End If
                    Catch ex As Exception

                    End Try
                    If txt_RoundOffLedger.Text = Nothing And (cb_roundoffAmt.SelectedItem <> Nothing And cb_roundoffAmt.SelectedItem <> "----Select the column----") Then
                        ErrorProvider1.SetError(txt_RoundOffLedger, "Please select the Round Off Ledger.")
                        TabControl1.SelectedTab = TabPage3
                        Exit Sub
                    End If
                End If

                ' The round-off amount is the last tax-related column added; every column after it
                ' is optional descriptive data.
                If txt_RoundOffLedger.Text <> Nothing And (cb_roundoffAmt.SelectedItem = Nothing Or cb_roundoffAmt.SelectedItem = "----Select the column----") Then
                    ErrorProvider1.SetError(cb_roundoffAmt, "Please select the Round Off Amount.")
                    TabControl1.SelectedTab = TabPage3
                    Exit Sub
                Else
                    If cb_roundoffAmt.SelectedItem <> Nothing AndAlso cb_roundoffAmt.SelectedItem.ToString <> "----Select the column----" Then
                        SelFldList.Add(cb_roundoffAmt.SelectedItem.ToString)
                    End If
                End If
                ' The optional descriptive columns are added in a fixed order, each only when its
                ' combo has a selection. Each Try swallows any error, so a failing read skips just
                ' that column.
                Try
                    If cb_TransType.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_TransType.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try
                Try
                    If cb_BuyerName.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_BuyerName.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_SalesRefNo.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_SalesRefNo.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_PartyName.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_PartyName.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_ValueDate.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_ValueDate.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_EnteredBy.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_EnteredBy.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try


                Try
                    If cb_InstNo.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_InstNo.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try


                Try
                    If cb_BillDueDate.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_BillDueDate.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try


                Try
                    If cb_GSTIN.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_GSTIN.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try


                Try
                    If cb_GSTRegType.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_GSTRegType.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try


                Try
                    If cb_Pan.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_Pan.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_VatTinNo.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_VatTinNo.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_CSTNo.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_CSTNo.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_PlaceOfSupply.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_PlaceOfSupply.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_StateName.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_StateName.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_Address1.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_Address1.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If cb_Country.SelectedItem <> Nothing Then
                        SelFldList.Add(cb_Country.SelectedItem.ToString)
                    End If
                Catch ex As Exception

                End Try
                ' Cost-centre, bill-wise and inventory columns are added only when their boxes are
                ' ticked. The validation above already required each of them, except the godown,
                ' to be chosen.
                If chk_CostCentreDetails.Checked = True Then
                    Try
                        If cb_Category.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_Category.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_CostCentre.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_CostCentre.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_CCDebit.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_CCDebit.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_CCCredit.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_CCCredit.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try
                End If
                If ch_BillWiseDetails.Checked = True Then
                    Try
                        If cb_BillType.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_BillType.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_RefName.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_RefName.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_BWDebit.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_BWDebit.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_BWCredit.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_BWCredit.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_CreditPeriod.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_CreditPeriod.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try
                End If
                If chk_InventoryDetails.Checked = True Then
                    Try
                        If cb_ItemName.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_ItemName.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_Qty.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_Qty.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_UOM.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_UOM.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_Rate.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_Rate.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If cb_LedgerItem.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_LedgerItem.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try
                    ' The godown is the one inventory column with no requirement; it is added only
                    ' when a selection exists.
                    Try
                        If cb_Godown.SelectedItem <> Nothing Then
                            SelFldList.Add(cb_Godown.SelectedItem.ToString)
                        End If
                    Catch ex As Exception

                    End Try
                End If

                ' Joins the names into a bracketed, comma-separated list. selflds starts as
                ' Nothing, and string concatenation treats Nothing as empty, so the first pass
                ' gives ",[Date]" and TrimStart then drops the leading comma. Example: Date, VchNo
                ' and Ledger give "[Date],[VchNo],[Ledger]".
                For ele As Integer = 0 To SelFldList.Count - 1
                    selflds = selflds + ",[" + SelFldList(ele).ToString() + "]"
                Next
                selflds = selflds.TrimStart(",")
                ' ConvertTextFieldToNumeric returns a sheet name, which is then selected. A
                ' failure in either step is ignored, and conversion continues on whichever sheet
                ' is active.
                Try
                    EXTN_ActivesheetSheetName = ConvertTextFieldToNumeric()
                    Globals.ThisAddIn.Application.Worksheets(EXTN_ActivesheetSheetName).[Select]()
                Catch ex As Exception

                End Try

                Dim ActivesheetSheetRowsCount As Integer = 0
                ' Multiple mode activates each sheet named in ListOfSelectedItems in turn to count
                ' its used rows. After the loop the last listed sheet is the active one when
                ' CheckForMultipleBankStatements runs.
                If Rb_Multiple.Checked = True Then
                    ProgressBar1.Visible = True
                    For WS As Integer = 0 To ListOfSelectedItems.Count - 1
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ListOfSelectedItems(WS).ToString).Activate()

                        ' pmax accumulates on every pass, so the rows of all listed sheets
                        ' reach ProgressBar1.Maximum.
                        If WS = 0 Then
                            ActivesheetSheetRowsCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                            pmax = ActivesheetSheetRowsCount
                        Else
                            ActivesheetSheetRowsCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                            pmax = pmax + ActivesheetSheetRowsCount
                        End If
                    Next
                    ' Example: two listed sheets with 100 and 250 used rows give pmax 350 and a
                    ' Maximum of 400; the value starts back at the minimum.
                    ProgressBar1.Maximum = pmax + 50
                    ProgressBar1.Value = ProgressBar1.Minimum


                    CheckForMultipleBankStatements()

                Else
                    ProgressBar1.Visible = True
                    ' UsedRange counts from the first used row, not always row 1. Example: 500
                    ' used rows give a Maximum of 513.
                    pmax = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                    ProgressBar1.Maximum = pmax + 13
                    ProgressBar1.Value = ProgressBar1.Minimum

                    ' The single-sheet conversion reads the active sheet, which the earlier Select
                    ' may have changed.
                    ConvertExcelToDataTable_SingleTransType()

                End If
                ' Sales and delivery-note runs use GetStatistics and set rbSales. Every other type
                ' uses SalesPurchGetStatistics and sets the flag that matches its radio button.
                ' This method only ever sets these flags to True and never clears them, so a flag
                ' set by an earlier click stays set.
                If rb_Sales.Checked = True Or Rb_DeliveryNote.Checked = True Then
                    GetStatistics()
                    If rb_Sales.Checked = True Or Rb_DeliveryNote.Checked = True Then
                        rbSales = True
                    End If
                Else
                    Call SalesPurchGetStatistics()
                    If rb_Sales.Checked = True Or Rb_DeliveryNote.Checked = True Then
                        rbSales = True
                    ElseIf RB_SalesReturn.Checked = True Then
                        rbSalereturn = True
                    ElseIf RB_Sales_Purchase.Checked = True Then
                        SalesPurchase = True
                    ElseIf RB_Sales_Return.Checked = True Then
                        SalesReturn = True
                    End If
                End If
            Else
                ' The multiple-row route checks the ledger-mapping grids before converting; the
                ' multiple-column route converts without these checks.
                If rb_MultipleRows.Checked = True Then
                    ' Any error in these grid checks, such as a grid without one of the named
                    ' columns, is ignored, and conversion still runs.
                    Try
                        ' The CGST/SGST grid is checked only when a rate column is chosen and at
                        ' least one of the second CGST or SGST amount columns is chosen.
                        If cb_ColumnToSegragateCGSTSGST.SelectedItem = Nothing OrElse cb_ColumnToSegragateCGSTSGST.SelectedItem.ToString = "----Select the column----" Then

                        Else
                            If (cb_CGSTAmt2.SelectedItem <> Nothing And cb_CGSTAmt2.SelectedItem <> "----Select the column----") Or (cb_SGSTAmt2.SelectedItem <> Nothing And cb_SGSTAmt2.SelectedItem <> "----Select the column----") Then
                                If cb_ColumnToSegragateCGSTSGST.SelectedItem = Nothing Then
                                    ErrorProvider1.SetError(cb_ColumnToSegragateCGSTSGST, "Please select the CGST/SGST Rate Column.")
                                    Exit Sub
                                End If
                                ' Every row except the grid's new-row slot must name the sales,
                                ' CGST and SGST ledgers. Convert.ToString turns a Nothing cell
                                ' into "", so an untouched cell counts as empty.
                                For Each SegRow As DataGridViewRow In dgv_SegrgatedDataCGSTSGST.Rows
                                    If Not SegRow.IsNewRow AndAlso (Convert.ToString(SegRow.Cells("GSTSalesLedger").Value) = "" Or Convert.ToString(SegRow.Cells("CGSTRateLedger").Value) = "" Or Convert.ToString(SegRow.Cells("SGSTRateLedger").Value) = "") Then
                                        MessageBox.Show("CGST/SGST Ledger name cells cannot be empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                Next
                            End If
                        End If

                        ' The IGST grid is checked under the same conditions, with its own rate
                        ' column and the second IGST amount column.
                        If cb_ColumnToSegragateIGST.SelectedItem = Nothing OrElse cb_ColumnToSegragateIGST.SelectedItem.ToString = "----Select the column----" Then

                        Else
                            If cb_IGSTAmt2.SelectedItem <> Nothing And cb_IGSTAmt2.SelectedItem <> "----Select the column----" Then
                                If cb_ColumnToSegragateIGST.SelectedItem = Nothing Then
                                    ErrorProvider1.SetError(cb_ColumnToSegragateIGST, "Please select the IGST Rate Column.")
                                    Exit Sub
                                End If
                                For Each SegRow As DataGridViewRow In dgv_SegrgatedDataIGST.Rows
                                    ' Each filled row needs both the sales ledger and the IGST
                                    ' ledger cells; one empty cell in any row stops the click.
                                    If Not SegRow.IsNewRow AndAlso (Convert.ToString(SegRow.Cells("GSTSalesLedger").Value) = "" Or Convert.ToString(SegRow.Cells("IGSTRateLedger").Value) = "") Then
                                        MessageBox.Show("IGST Ledger name cells cannot be empty.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Exit Sub
                                    End If
                                Next
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    ProgressBar1.Visible = True
                    ' The progress range is the same as for a single sheet: used rows plus 13.
                    pmax = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                    ProgressBar1.Maximum = pmax + 13
                    ProgressBar1.Value = ProgressBar1.Minimum
                    ' Both multiple routes call GetStatistics and set none of the sales-type
                    ' flags.
                    ConvertExcelToDataTable_MultipleTransType_Auto()
                    GetStatistics()
                Else
                    ProgressBar1.Visible = True
                    pmax = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                    ProgressBar1.Maximum = pmax + 13
                    ProgressBar1.Value = ProgressBar1.Minimum
                    ConvertExcelToDataTable_Multiple_Column_TransType_Auto()
                    GetStatistics()
                End If
            End If
            Try
                ' Reselects the sheet named in ActivesheetSheetName, a value this method does not
                ' set; if no such sheet exists, the error is ignored.
                Globals.ThisAddIn.Application.Worksheets(ActivesheetSheetName).[Select]()
            Catch ex As Exception

            End Try

            'To check the data availability 
            If dgv_SalesData.Rows.Count = 0 Then
                ' An empty grid ends the click with the result tabs still removed and btn_FillData
                ' still visible, so the user can change options and try again.
                ProgressBar1.Visible = False
                MessageBox.Show("No data available. Please select correct options to convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            'Audit trail
            GFName = "Sales"
            ' The audit-trail fields are set just before TCAAT_AddTo_Table(1) is called. The sheet
            ' recorded is the one active at the click, not the one selected after conversion.
            ALgReFirstFld = txt_CompanyName.Text
            ALgReSecFld = ""
            ActLogWorkbookName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
            ActLogWorkSheetName = CurrentSheetName
            ActLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            TCAAT_AddTo_Table(1)
            ' The tabs removed before conversion are appended to the end of the tab list, after
            ' any tabs still present.
            TabControl1.TabPages.Add(TabPage2)
            TabControl1.TabPages.Add(tab_Statistics)
            ProgressBar1.Visible = False
            TabControl1.SelectedTab = TabPage2
            ' Hides the fill button and shows the row-deletion and form-view buttons, so the fill
            ' cannot be run a second time from this state.
            btn_DeleteUnwantedRows.Visible = True
            btn_FormView.Visible = True
            btn_FillData.Visible = False
            Me.Focus()
        Catch ex As Exception
            ' If the failure came after the tabs were removed, they stay hidden, and btn_FillData
            ' stays visible for another try; any flags already set keep their values.
            ProgressBar1.Visible = False
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
