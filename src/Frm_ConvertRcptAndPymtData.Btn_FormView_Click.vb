' Turns the table that PreviewData fills into a voucher preview grid, shows it in a
' Frm_PreviewServices dialog, then saves the active workbook and checks its voucher numbers. The
' click handler has two bodies, chosen by the single-row checkbox. The merging body folds
' consecutive rows into running debit, credit and cost-centre totals, keyed on ledger and voucher
' number. The plain body copies cells one to one and renames compact cost-centre headers on row 1
' of the active sheet. Both bodies add one grid row per source row before copying, so grid row N
' mirrors dtPreview row N until the merging body runs its deletion pass. State shared with the
' rest of the form includes dtPreview, IsOptionalValue, closeform, finalsheetname and the
' cost-centre keep list, and the closing save and check follow whichever body ran.
Imports Newtonsoft.Json
Imports System.Data
Imports WINCER_GRD
Imports WinCerPF
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This handler fills the voucher preview from dtPreview. When the single-row option is
    ''' checked, consecutive rows with the same ledger and voucher are merged into one row with
    ''' summed amounts. Otherwise each source row is copied one to one. It then shows the preview
    ''' modally, and afterwards selects finalsheetname, saves the workbook and runs the duplicate
    ''' voucher number check. Any Exit Sub before the preview also skips that save and check.
    ''' </summary>
    Private Sub Btn_FormView_Click(sender As Object, e As EventArgs) Handles btn_FormView.Click
        Try
            ' This runs before the merge loop, whose cost-centre tests compare
            ' TransIdHavingDuplicates against "No". Any failure here is swallowed and the preview
            ' still goes ahead.
            Code2IdentifyDuplicates()
        Catch ex As Exception

        End Try
        ' closeform is reset for each preview. It is read after the modal preview returns to
        ' decide whether this form closes as well.
        closeform = False
        ' The two bodies under this test repeat the same validation, preview setup, field copies
        ' and header colouring, so a change to any shared step has to be made in both. They differ
        ' where merging needs it. The merging body sorts payment-only data, puts the voucher
        ' number in the SlNo cell, converts amounts to Double and folds rows together. The plain
        ' body copies SlNo and amounts as text and renames cost-centre headers on row 1 of the
        ' active sheet.
        If Chk_RctPymt_TotalMultipleTransInSigleRow.Checked Then

            ' Every failure inside this body lands in the empty catch at its end with no message.
            ' Control then falls through to the workbook save and duplicate check that follow both
            ' bodies. Only the explicit Exit Sub paths skip that closing step.
            Try
                ' Checks run in this order: a bank statement import with no file path, then the
                ' Input tab still selected, then an empty data grid on TabPage2.
                If rb_ImportBankStatement.Checked = True And txt_BrowsePath.Text = "" Then
                    ' Only the bank-statement import route needs a browse path. With the other
                    ' source option, an empty path passes this check.
                    MessageBox.Show("Please import the Sales format.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf TabControl1.SelectedTab.Name = "Input" Then
                    MessageBox.Show("Please click on convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf TabControl1.SelectedTab.Name = "TabPage2" Then
                    ' The count is taken from the converted grid on TabPage2, so an empty
                    ' conversion stops the preview before PreviewData is called.
                    If dgv_SalesData.Rows.Count = 0 Then
                        MessageBox.Show("No data available to preview.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If

                Dim SF_PS As Frm_PreviewServices
                Dim i As Integer
                Dim sno As Integer

                Try

                    ' This handler only ever sets IsOptionalValue to True. A True value from an
                    ' earlier click stays after the box is cleared.
                    If Chk_ISOptional.Checked Then
                        IsOptionalValue = True
                    End If
                Catch ex As Exception

                End Try
                ' PreviewData fills dtPreview. An empty result stops here before any preview state
                ' is built.
                PreviewData()

                ' dtPreview is a form-level table, so whatever PreviewData leaves in it is also
                ' what the preview form receives below.
                If dtPreview.Rows.Count = 0 Then
                    MessageBox.Show("No data available. Please select correct options to preview vouchers", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                'Sort the data

                If chk_Payments.Checked And chk_Receipts.Checked = False Then
                    ' Merging joins only neighbouring rows, so row order decides which rows can
                    ' fold together. Payment-only data is sorted by the columns at index 4 and
                    ' then index 6 of dtPreview. They are picked by position, so reordering the
                    ' columns PreviewData builds changes the sort. Receipt-only and combined runs
                    ' keep the order PreviewData returned. If setting the sort fails, dtPreview
                    ' keeps its earlier order, because the catch is empty.
                    Try 'For Payment
                        Dim view As DataView
                        view = dtPreview.DefaultView
                        ' The DataView sort is applied by copying the view into a new table. Later
                        ' steps and the preview form use that copy.
                        view.Sort = dtPreview.Columns(4).ColumnName & " Asc," & dtPreview.Columns(6).ColumnName & " Asc"
                        ' The old table is dropped from dtPreview. The copy made by ToTable holds
                        ' its rows in sorted order, so the row indexes used in the loop refer to
                        ' that order.
                        dtPreview = New System.Data.DataTable
                        dtPreview = view.ToTable

                    Catch ex As Exception

                    End Try
                End If
                EndPrb()
                ProgressBar1.Visible = True


                ' A new preview form is built on every click, so its grid starts with no rows from
                ' an earlier preview.
                SF_PS = New Frm_PreviewServices
                ' The preview form receives this form's statistics grid object itself, not a copy.
                ' Anything the preview does to that grid shows on the statistics tab here.
                SF_PS.DataGridView1 = dgv_Statistics
                SF_PS.TypeOfData = "ReceiptPayment"
                Try

                    ' If neither Receipts nor Payments is checked, RctPymt_ShtName keeps whatever
                    ' value the preview form already had.
                    If chk_Receipts.Checked And chk_Payments.Checked = False Then
                        ' The sheet name handed on follows the voucher types ticked: receipt-only,
                        ' payment-only, or both together.
                        SF_PS.RctPymt_ShtName = "ReceiptVch"
                    ElseIf chk_Receipts.Checked = False And chk_Payments.Checked Then
                        SF_PS.RctPymt_ShtName = "PaymentVch"
                    ElseIf chk_Receipts.Checked And chk_Payments.Checked Then
                        SF_PS.RctPymt_ShtName = "RctPymtVch"
                    End If

                Catch ex As Exception

                End Try

                If SF_PS.TypeOfData = "ReceiptPayment" Then
                    ' TransType is made visible because the loop below fills it from the Trans
                    ' Type source column.
                    SF_PS.dgv_PreviewData.Columns("TransType").Visible = True
                End If
                ' Loadtallydata is set one way or the other on every click, so it follows the
                ' checkbox. IsOptionalValue above is only ever raised.
                If chk_LoadTallyData.Checked Then
                    SF_PS.Loadtallydata = True
                Else
                    SF_PS.Loadtallydata = False
                End If

                ' DataTable is a reference type, so the preview form gets the same table object
                ' that this loop reads.
                SF_PS.dtpreviewdata = dtPreview

                ' rb_Manual is set before LedgerColforExcel runs. The ledger step below reads
                ' rb_LoadTallyData after this.
                SF_PS.rb_Manual.Checked = True
                SF_PS.LedgerColforExcel()

                Try
                    ' The company name entered on this form becomes the preview's file name text.
                    ' A failure to set it is ignored and the preview still opens.
                    SF_PS.txt_FileName.Text = txt_CompanyName.Text
                Catch ex As Exception

                End Try

                sno = 0

                sno = 1


                ' One grid row is added per source row before the loop, so grid row N always
                ' matches dtPreview row N while the loop runs. Merged rows are only queued in
                ' Ary_Row2Delete and removed after the loop, which keeps every row - DebitCount
                ' and row - CreditCount offset pointing at the right grid row.
                ProgressBar1.Maximum = dtPreview.Rows.Count
                For rowCount As Integer = 0 To dtPreview.Rows.Count - 1
                    SF_PS.dgv_PreviewData.Rows.Add()
                Next

                i = 0

                Dim listOfItems As New List(Of String)
                Try
                    'add items
                    listOfItems.Add("Unknown")
                    listOfItems.Add("Compostion")
                    listOfItems.Add("Consumer")
                    listOfItems.Add("Regular")
                    listOfItems.Add("Unregistered")
                Catch ex As Exception

                End Try


                ' Debit state: DebitLedger, DRVchNo and DR_SlNo describe the last kept debit row,
                ' DRAmt is its running total, and DebitCount is how many rows back it lies. Credit
                ' state mirrors this with CreditLedger, CRVchNo, PrevCR, PrevCRAmt and
                ' CreditCount.
                Dim Ary_DR As New ArrayList
                Dim Ary_CR As New ArrayList
                Dim Ary_DRSNo As New ArrayList
                Dim Ary_CRSNo As New ArrayList
                Dim TrSNo As String = ""
                Dim PrevCR As String = ""
                Dim CreditLedger As String = ""
                Dim CRVchNo As String = ""
                Dim PrevCRAmt As Double = 0
                Dim ValueInForm As String = ""
                Dim DR_SlNo As String = ""
                Dim DebitLedger As String = ""
                Dim DRVchNo As String = ""
                Dim DRAmt As Double = 0
                Dim Ary_DR_CC As New ArrayList
                Dim Ary_CR_CC As New ArrayList
                Dim Ary_DRSNo_CC As New ArrayList
                Dim Ary_CRSNo_CC As New ArrayList
                Dim CRSNo As String = ""
                Dim CRVal As String = ""
                Dim CR_VchNo As String = ""
                Dim PrevDRAmt As Double = 0
                Dim CreditCount As Integer = 0
                Dim DRSNo As String = ""
                Dim DRVal As String = ""
                Dim TrVchNo As String = ""
                Dim CRAmt As Double = 0
                Dim DebitCount As Integer = 0
                Dim Ary_Rows As New ArrayList
                Dim Ary_Row2Delete As New ArrayList
                ' VchCount goes up once for each new kept debit or credit row whose voucher number
                ' differs from the previous kept row on the same side. RoundOff ledgers are
                ' skipped. Both sides add to this one counter.
                Dim VchCount As Integer = 0
                ' CCCategory and CCCentre hold the category and centre last written by a row that
                ' started a cost-centre split. A later row continues that split only when it
                ' repeats both values exactly, compared as text.
                Dim CCCategory As String = ""
                Dim CCCentre As String = ""
                ' DRCCAmount and CRCCAmount keep the CC Debit and CC Credit amounts of the row
                ' that started the split, as Double. They change only when a starting row supplies
                ' a non-blank value, so a blank amount leaves the earlier split's figure in place.
                Dim DRCCAmount As Double = 0
                Dim CRCCAmount As Double = 0
                ' DRCCTransAmount and CRCCTransAmount are the running cost-centre totals written
                ' back onto the kept row. They restart at zero whenever the debit or credit block
                ' starts a new kept row, not when a new cost-centre split starts.
                Dim DRCCTransAmount As Double = 0
                Dim CRCCTransAmount As Double = 0

                ' Each pass reads dtPreview row `row` and writes grid row `row`. Every field sits
                ' in its own Try. A column that PreviewData did not produce, or a value that fails
                ' to convert, blanks only that one cell and the loop goes on.
                For row As Integer = 0 To dtPreview.Rows.Count - 1
                    ValueInForm = ""
                    TrSNo = ""
                    i = i + 1
                    Try
                        ' A blank SlNo keeps the previous row's serial, so continuation lines of a
                        ' multi-line entry count as part of the same serial for the total resets
                        ' below.
                        If dtPreview.Rows(row)("SlNo").ToString <> "" Then
                            ' DRSNo and CRSNo always receive the same serial. They are kept apart
                            ' because each is compared with a different last-kept serial: DR_SlNo
                            ' for debits and PrevCR for credits.
                            DRSNo = dtPreview.Rows(row)("SlNo").ToString
                            CRSNo = dtPreview.Rows(row)("SlNo").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        ' The running totals restart only when the serial number changes. Rows
                        ' sharing a serial keep adding to the same totals.
                        If DR_SlNo <> DRSNo Then
                            ' Example: the kept debit row on serial 3 has reached 150, and the
                            ' next row carries serial 4. DRAmt drops to 0 here, before the debit
                            ' block adds that row's amount.
                            DRAmt = 0
                        End If
                        ' PrevCR moves only when a new kept credit row starts. Once the serial
                        ' changes, the credit total is cleared on every pass until a new kept
                        ' credit row records the current serial.
                        If PrevCR <> CRSNo Then
                            PrevCRAmt = 0

                        End If
                    Catch ex As Exception

                    End Try

                    Try

                        If dtPreview.Rows(row)("Date").ToString <> "" Then
                            ' Dates are cut to midnight and written as text in SystemDateFormat. A
                            ' value that fails to convert leaves the cell empty, because the
                            ' exception is caught.
                            Dim dateconvert As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Date").ToString)
                            Dim newFormat As Date = New Date(dateconvert.Year, dateconvert.Month, dateconvert.Day).Date

                            SF_PS.dgv_PreviewData.Rows(row).Cells("TrDate").Value = newFormat.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(row)("LedgerName").ToString <> "" Then

                            ' A ledger missing from ListofLedgers shows a message, switches the
                            ' preview to Manual and still writes the ledger name, so no row is
                            ' dropped for a missing ledger.
                            If SF_PS.rb_LoadTallyData.Checked Then
                                If SF_PS.ListofLedgers.Contains(dtPreview.Rows(row)("LedgerName").ToString) Then
                                    SF_PS.dgv_PreviewData.Rows(row).Cells("Led_Name").Value = dtPreview.Rows(row)("LedgerName").ToString
                                Else
                                    MessageBox.Show("Ledgers not available in Tally. Please make sure the ledgers are created.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                    SF_PS.rb_Manual.Checked = True
                                    SF_PS.dgv_PreviewData.Rows(row).Cells("Led_Name").Value = dtPreview.Rows(row)("LedgerName").ToString
                                End If
                            Else 'On selection of radio button Manual, do not load ledger names from tally
                                SF_PS.dgv_PreviewData.Rows(row).Cells("Led_Name").Value = dtPreview.Rows(row)("LedgerName").ToString
                            End If
                            ' A blank ledger leaves DRVal and CRVal at the previous row's ledger,
                            ' so a blank-ledger row compares as the same ledger in the merge
                            ' tests.
                            DRVal = dtPreview.Rows(row)("LedgerName").ToString
                            CRVal = dtPreview.Rows(row)("LedgerName").ToString

                        End If
                    Catch ex As Exception

                    End Try


                    Try
                        ' Voucher type is copied for each row. Merged rows lose theirs at
                        ' deletion, leaving the kept row's value.
                        If dtPreview.Rows(row)("VchType").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("VchType").Value = dtPreview.Rows(row)("VchType").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("VchNumber").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("VchNumber").Value = dtPreview.Rows(row)("VchNumber").ToString
                            ' In this mode the SlNo cell takes the voucher number, not the source
                            ' SlNo. A blank voucher number keeps TrVchNo and CR_VchNo from the
                            ' previous row.
                            SF_PS.dgv_PreviewData.Rows(row).Cells("SlNo").Value = dtPreview.Rows(row)("VchNumber").ToString
                            TrVchNo = dtPreview.Rows(row)("VchNumber").ToString
                            CR_VchNo = dtPreview.Rows(row)("VchNumber").ToString

                        End If

                    Catch ex As Exception

                    End Try

                    Try


                        ' A blank or non-numeric Debit makes this conversion throw, and the whole
                        ' debit block is skipped, including the CreditCount step at its end. The
                        ' counters line up with the distance back to the kept rows only when each
                        ' row has a number in exactly one of Debit and Credit and leaves the other
                        ' blank. Then each row advances each counter exactly once.
                        Dim TempVar10 As Double = Convert.ToDouble(dtPreview.Rows(row)("Debit").ToString)
                        Try
                            ' This row continues the last kept debit row when it has the same
                            ' ledger and voucher number. Its amount is added to the running total,
                            ' the total is written onto the kept row DebitCount rows above, and
                            ' this row is queued for removal. Example: a new serial on grid row 2
                            ' with ledger "Bank", voucher 7 and debits 100, 50, 25 on rows 2 to 4,
                            ' credits blank. Row 2 keeps 100. Row 3 writes 150 onto row 2. Row 4
                            ' writes 175 onto row 2. Rows 3 and 4 are queued for removal.
                            If DebitLedger = DRVal And DRVchNo = TrVchNo Then
                                ' TempVar100 parses the same Debit cell as TempVar10 above, so the
                                ' amount added is the value already known to be numeric.
                                Dim TempVar100 As Double = Convert.ToDouble(dtPreview.Rows(row)("Debit").ToString)
                                DRAmt = DRAmt + TempVar100
                                ' Only the kept row's Debit cell is rewritten. This row's own
                                ' Debit cell is never filled, and the row itself is removed later
                                ' unless the cost-centre keep list holds it.
                                SF_PS.dgv_PreviewData.Rows(row - DebitCount).Cells("Debit").Value = DRAmt
                                DebitCount = DebitCount + 1
                                Ary_Row2Delete.Add(row)
                            Else

                                ' A zero debit neither starts a new kept row nor touches the
                                ' running debit state.
                                If TempVar10 <> 0 Or TempVar10 <> 0 Then

                                    ' The kept row's Debit cell holds a Double. The running total
                                    ' a few steps below is read back from this same cell.
                                    SF_PS.dgv_PreviewData.Rows(row).Cells("Debit").Value = Convert.ToDouble(dtPreview.Rows(row)("Debit").ToString)
                                    ' A RoundOff ledger still becomes a kept row and updates the
                                    ' debit state. It is only left out of VchCount.
                                    If dtPreview.Rows(row)("LedgerName").ToString = "RoundOff" Then

                                    Else
                                        ' DRVchNo still holds the previous kept row's voucher
                                        ' number here, because it is overwritten only afterwards.
                                        ' The comparison depends on that order.
                                        If DRVchNo = TrVchNo Then

                                        Else
                                            VchCount += 1
                                        End If
                                    End If

                                    ' These values come straight from dtPreview, not from DRVal
                                    ' and TrVchNo. A blank ledger is therefore stored blank.
                                    ' Because DRVal never goes back to blank once a ledger has
                                    ' been seen, a stored blank ledger can match only while no
                                    ' earlier row has supplied one.
                                    DR_SlNo = dtPreview.Rows(row)("SlNo").ToString
                                    DebitLedger = dtPreview.Rows(row)("LedgerName").ToString
                                    DRVchNo = dtPreview.Rows(row)("VchNumber").ToString
                                    ' DRAmt is added to, not replaced. A new kept row starts from
                                    ' zero only when the serial number changed on this row, which
                                    ' triggers the reset near the top of the loop. With the same
                                    ' serial the earlier total carries on.
                                    DRAmt = Convert.ToDouble(DRAmt) + Convert.ToDouble(SF_PS.dgv_PreviewData.Rows(row).Cells("Debit").Value)

                                    ' The next row is one below the kept row, so the distance
                                    ' restarts at 1. The cost-centre debit total restarts with
                                    ' each new kept debit row.
                                    DebitCount = 1
                                    DRCCTransAmount = 0

                                End If
                            End If

                            ' Every row that gets through the debit block sits one row further
                            ' from the last kept credit row.
                            CreditCount = CreditCount + 1
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                    End Try

                    Try

                        ' A blank or non-numeric Credit throws here and skips the whole credit
                        ' block, including the DebitCount step at its end. This is the same rule
                        ' the debit side follows.
                        Dim TempVar11 As Double = Convert.ToDouble(dtPreview.Rows(row)("Credit").ToString)
                        Try
                            ' This mirrors the debit merge for credits. It uses CreditLedger and
                            ' CRVchNo from the last kept credit row and writes the running total
                            ' PrevCRAmt back onto that row.
                            If CreditLedger = CRVal And CRVchNo = CR_VchNo Then
                                Dim TempVar110 As Double = Convert.ToDouble(dtPreview.Rows(row)("Credit").ToString)
                                PrevCRAmt = PrevCRAmt + TempVar110
                                ' Example with debits blank and ledger, voucher and serial
                                ' unchanged: kept credit row 5 holds 200 and CreditCount is 1. Row
                                ' 6, credit 30, writes 230 onto row 6 - 1 = 5, and CreditCount
                                ' becomes 2. Row 7, credit 20, writes 250 onto row 7 - 2 = 5. Rows
                                ' 6 and 7 are queued for removal.
                                SF_PS.dgv_PreviewData.Rows(row - CreditCount).Cells("Credit").Value = PrevCRAmt
                                CreditCount = CreditCount + 1
                                Ary_Row2Delete.Add(row)
                            Else
                                ' Example: a row whose credit is 0 and whose ledger differs from
                                ' the kept one leaves CreditLedger, CRVchNo and PrevCRAmt
                                ' untouched. A later row that matches the earlier kept credit row
                                ' still folds into it.
                                If TempVar11 <> 0 Or TempVar11 <> 0 Then
                                    SF_PS.dgv_PreviewData.Rows(row).Cells("Credit").Value = Convert.ToDouble(dtPreview.Rows(row)("Credit").ToString)


                                    If dtPreview.Rows(row)("LedgerName").ToString = "RoundOff" Then

                                    Else
                                        ' CRVchNo is compared before it is replaced below.
                                        ' VchCount is the same counter the debit side uses, so
                                        ' both kinds of kept row add to it.
                                        If CRVchNo = CR_VchNo Then

                                        Else
                                            VchCount += 1
                                        End If
                                    End If


                                    ' PrevCR records the serial of this kept credit row for the
                                    ' reset test at the top of the loop. CreditLedger and CRVchNo
                                    ' come from dtPreview, so a blank ledger here matches CRVal
                                    ' only while no earlier row has supplied one.
                                    PrevCR = dtPreview.Rows(row)("SlNo").ToString
                                    CreditLedger = dtPreview.Rows(row)("LedgerName").ToString
                                    CRVchNo = dtPreview.Rows(row)("VchNumber").ToString
                                    ' PrevCRAmt is added to, not replaced. A new kept credit row
                                    ' on the same serial as the previous one carries that total
                                    ' forward.
                                    PrevCRAmt = Convert.ToDouble(PrevCRAmt) + Convert.ToDouble(SF_PS.dgv_PreviewData.Rows(row).Cells("Credit").Value)

                                    CreditCount = 1
                                    CRCCTransAmount = 0
                                End If
                            End If

                            ' Every row that gets through the credit block sits one row further
                            ' from the last kept debit row.
                            DebitCount = DebitCount + 1
                        Catch ex As Exception

                        End Try
                    Catch ex As Exception

                    End Try

                    Try
                        ' Narration, LedgerWiseNarration and the other text fields are copied onto
                        ' every row, merged or not. Merged rows are deleted later, so only the
                        ' kept row's texts reach the preview unless the cost-centre keep list
                        ' saves the row.
                        If dtPreview.Rows(row)("Narration").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("Narration").Value = dtPreview.Rows(row)("Narration").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("LedgerWiseNarration").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("LedgerWiseNarration").Value = dtPreview.Rows(row)("LedgerWiseNarration").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If cb_TransType.SelectedItem <> "" Or cb_TransType.SelectedItem <> "----Select the column----" Then
                            Dim trans As String
                            ' The "Trans Type" column is read directly. If the column is missing,
                            ' the exception leaves TransType blank. Matching is case-insensitive
                            ' through LCase, both spellings of "electronic dd / po" map to the
                            ' same value, and any unlisted value leaves the cell blank.
                            trans = LCase(dtPreview.Rows(row)("Trans Type").ToString) 'Description For Other Formats

                            If trans = "atm" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "ATM"
                            ElseIf trans = "cash" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Cash"
                            ElseIf trans = "cheque" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Cheque"
                            ElseIf trans = "card" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Card"
                            ElseIf trans = "ecs" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "ECS"
                            ElseIf trans = "electronic cheque" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Electronic Cheque"
                            ElseIf trans = "electronic dd / po" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Electronic DD / PO"
                            ElseIf trans = "electronic dd/po" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Electronic DD / PO"
                            ElseIf trans = "same bank transfer" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Same Bank Transfer"
                            ElseIf trans = "others" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Others"
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        ' A blank Cheque No leaves ChequeNo empty unless Inst No further down
                        ' supplies a value.
                        If dtPreview.Rows(row)("Cheque No").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("ChequeNo").Value = dtPreview.Rows(row)("Cheque No").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Sales Ref No is written to both ReferenceNo and SalesRefNo.
                        If dtPreview.Rows(row)("Sales Ref No").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("ReferenceNo").Value = dtPreview.Rows(row)("Sales Ref No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Place Of Supply").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("PlaceOfSupply").Value = dtPreview.Rows(row)("Place Of Supply").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Party Name").ToString <> "" Then
                            ' Party Name fills PartyLedgerName, a column separate from Led_Name,
                            ' which holds the row's own ledger.
                            SF_PS.dgv_PreviewData.Rows(row).Cells("PartyLedgerName").Value = dtPreview.Rows(row)("Party Name").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Buyer Name").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BuyerName").Value = dtPreview.Rows(row)("Buyer Name").ToString
                        End If

                    Catch ex As Exception

                    End Try


                    Try

                        If dtPreview.Rows(row)("Value Date").ToString <> "" Then
                            ' Value Date, Instrument Date and Bill Due Date go through the same
                            ' steps as Date: CurrentDate_For_Date_format, then the time part is
                            ' dropped, then the value is written as text in SystemDateFormat. A
                            ' value that fails to convert leaves only that cell empty.
                            Dim dateconvert As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Value Date").ToString)
                            Dim newFormat As Date = New Date(dateconvert.Year, dateconvert.Month, dateconvert.Day).Date

                            SF_PS.dgv_PreviewData.Rows(row).Cells("ValueDate").Value = newFormat.ToString(SystemDateFormat)
                        End If

                    Catch ex As Exception

                    End Try

                    Try

                        If dtPreview.Rows(row)("Instrument Date").ToString <> "" Then
                            Dim InstrumentDate As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Instrument Date").ToString)

                            Dim InstrumentDateTime As Date = New Date(InstrumentDate.Year, InstrumentDate.Month, InstrumentDate.Day).Date
                            SF_PS.dgv_PreviewData.Rows(row).Cells("InstrumentDate").Value = InstrumentDateTime.ToString(SystemDateFormat)

                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Sales Ref No").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("SalesRefNo").Value = dtPreview.Rows(row)("Sales Ref No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Entered By").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("EnteredBy").Value = dtPreview.Rows(row)("Entered By").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' In Visual Basic, comparing a String with Nothing treats Nothing as an
                        ' empty string, so this is the same non-blank test as elsewhere. Inst No
                        ' runs after Cheque No and overwrites ChequeNo when both are present.
                        If dtPreview.Rows(row)("Inst No").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("ChequeNo").Value = dtPreview.Rows(row)("Inst No").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Bill Due Date").ToString <> "" Then
                            Dim BilldueDate As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Bill Due Date").ToString)

                            Dim BilldueDateTime As Date = New Date(BilldueDate.Year, BilldueDate.Month, BilldueDate.Day).Date
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BillDueDate").Value = BilldueDateTime.ToString(SystemDateFormat)
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' GSTIN through State Name are plain text copies, each written only when
                        ' non-blank. An empty source leaves the grid row's cell empty.
                        If dtPreview.Rows(row)("GSTIN").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("GSTIN").Value = dtPreview.Rows(row)("GSTIN").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("GST Registration Type").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("GSTRegisterationType").Value = dtPreview.Rows(row)("GST Registration Type").ToString
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(row)("PAN").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("PAN").Value = dtPreview.Rows(row)("PAN").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("VAT TIN No").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("VATTINNo").Value = dtPreview.Rows(row)("VAT TIN No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("CST No").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("CSTNo").Value = dtPreview.Rows(row)("CST No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Address1").ToString <> "" Then
                            ' Address1 from the source lands in the preview's Address column.
                            SF_PS.dgv_PreviewData.Rows(row).Cells("Address").Value = dtPreview.Rows(row)("Address1").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Country").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("Country").Value = dtPreview.Rows(row)("Country").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(row)("State Name").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("StateName").Value = dtPreview.Rows(row)("State Name").ToString
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        If dtPreview.Rows(row)("Place Of Supply").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("PlaceOfSupply").Value = dtPreview.Rows(row)("Place Of Supply").ToString
                        End If
                    Catch ex As Exception
                    End Try

                    ' Ary_Row2DeleteInCC and CC_OldValue are declared outside this method and are
                    ' not cleared in this handler, so entries from an earlier click are still
                    ' present.
                    If chk_CostCentreDetails.Checked Then

                        ' Cost-centre merging runs only for receipt-only or payment-only runs.
                        ' With both voucher types ticked neither branch matches, so in this mode
                        ' no cost-centre values reach the preview and these rows do not set
                        ' CCAvailable.
                        If chk_Receipts.Checked And chk_Payments.Checked = False Then

                            ' Receipts only: cost-centre splits are keyed to the credit side. A
                            ' row continues the split when its credit ledger and voucher match the
                            ' last kept credit row, and its category and centre equal the last
                            ' ones seen.
                            If CreditLedger = CRVal And CRVchNo = CR_VchNo And CCCategory = dtPreview.Rows(row)("Cost Category").ToString And CCCentre = dtPreview.Rows(row)("Cost Centre").ToString And TransIdHavingDuplicates <> "No" Then
                                Try
                                    ' On a continuing row, the category and centre are written
                                    ' onto this row's own grid row, while the CC amounts are
                                    ' written back onto the kept row.
                                    If dtPreview.Rows(row)("Cost Category").ToString <> "" Then
                                        SF_PS.CCAvailable = True


                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CostCategory").Value = dtPreview.Rows(row)("Cost Category").ToString

                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    If dtPreview.Rows(row)("Cost Centre").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CostCentre").Value = dtPreview.Rows(row)("Cost Centre").ToString

                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    ' DRCCAmount from the split's starting row is added in on each
                                    ' continuing row along with the row's own CC Debit, in the
                                    ' same way as the credit side below.
                                    If dtPreview.Rows(row)("CC Debit").ToString <> "" Then
                                        SF_PS.CCAvailable = True
                                        DRCCTransAmount = DRCCTransAmount + DRCCAmount + Convert.ToDouble(dtPreview.Rows(row)("CC Debit").ToString)
                                        ' Here CreditCount has already been increased for this
                                        ' merged row, so row - CreditCount + 1 is the kept credit
                                        ' row.
                                        SF_PS.dgv_PreviewData.Rows(row - CreditCount + 1).Cells("CCDebit").Value = Convert.ToDouble(DRCCTransAmount)
                                    End If
                                Catch ex As Exception

                                End Try
                                Try

                                    If dtPreview.Rows(row)("CC Credit").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        ' The kept row's own CC Credit (CRCCAmount) is added in
                                        ' along with this row's amount. Example: a kept CC credit
                                        ' of 100 and one continuation of 40 writes 140 onto the
                                        ' kept row.
                                        CRCCTransAmount = CRCCTransAmount + CRCCAmount + Convert.ToDouble(dtPreview.Rows(row)("CC Credit").ToString)

                                        ' With a second continuation of 30, the total becomes 140
                                        ' + 100 + 30 = 270. CRCCAmount is added again on each
                                        ' continuing row, and CRCCTransAmount carries the previous
                                        ' sum.
                                        SF_PS.dgv_PreviewData.Rows(row - CreditCount + 1).Cells("CCCredit").Value = Convert.ToDouble(CRCCTransAmount)
                                        ' A row repeating the previous category and centre takes
                                        ' that split's start row back off the keep list, so the
                                        ' start row no longer survives the deletion pass because
                                        ' of its cost centre.
                                        Ary_Row2DeleteInCC.Remove(CC_OldValue)
                                        If CCCentre = dtPreview.Rows(row)("Cost Centre").ToString Then 'for deleting duplicate rows for >2 multiple Cost centres
                                        Else
                                            Dim lrow As Integer = row
                                            If Ary_Row2DeleteInCC.Contains(lrow) Then

                                            Else
                                                Ary_Row2DeleteInCC.Add(row)

                                            End If

                                        End If


                                    End If

                                Catch ex As Exception

                                End Try
                            Else
                                Try
                                    ' A row that does not continue the split becomes the new
                                    ' reference. Category and centre replace CCCategory and
                                    ' CCCentre only when non-blank, so a blank category keeps the
                                    ' previous one for the next row's comparison.
                                    If dtPreview.Rows(row)("Cost Category").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CostCategory").Value = dtPreview.Rows(row)("Cost Category").ToString
                                        CCCategory = dtPreview.Rows(row)("Cost Category").ToString
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    If dtPreview.Rows(row)("Cost Centre").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CostCentre").Value = dtPreview.Rows(row)("Cost Centre").ToString
                                        CCCentre = dtPreview.Rows(row)("Cost Centre").ToString
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    If dtPreview.Rows(row)("CC Debit").ToString <> "" Then
                                        SF_PS.CCAvailable = True
                                        ' A starting row's CC cells hold the text copied from
                                        ' dtPreview. A kept row rewritten by a continuation holds
                                        ' a Double total instead.
                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CCDebit").Value = dtPreview.Rows(row)("CC Debit").ToString
                                        ' A blank CC Debit leaves DRCCAmount at the earlier
                                        ' split's amount, and that figure then feeds the next
                                        ' continuation's total.
                                        DRCCAmount = Convert.ToDouble(dtPreview.Rows(row)("CC Debit").ToString)
                                    End If
                                Catch ex As Exception

                                End Try
                                Try

                                    If dtPreview.Rows(row)("CC Credit").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CCCredit").Value = dtPreview.Rows(row)("CC Credit").ToString
                                        CRCCAmount = Convert.ToDouble(dtPreview.Rows(row)("CC Credit").ToString)
                                        ' Rows on Ary_Row2DeleteInCC survive the deletion pass
                                        ' even when they are queued in Ary_Row2Delete. This keeps
                                        ' a merged credit line visible as its own cost-centre
                                        ' split. CC_OldValue remembers this row so that a
                                        ' following repeat of the same category and centre can
                                        ' take it back off the list.
                                        Ary_Row2DeleteInCC.Add(row)
                                        CC_OldValue = row
                                    End If
                                Catch ex As Exception

                                End Try
                            End If

                        ElseIf chk_Receipts.Checked = False And chk_Payments.Checked Then

                            ' Payments only: the same split handling keyed to the debit side, with
                            ' DebitLedger and DRVchNo from the last kept debit row.
                            If DebitLedger = DRVal And DRVchNo = TrVchNo And CCCategory = dtPreview.Rows(row)("Cost Category").ToString And CCCentre = dtPreview.Rows(row)("Cost Centre").ToString And TransIdHavingDuplicates <> "No" Then
                                Try
                                    ' As on the receipt side, the continuing row keeps its own
                                    ' category and centre text, while the amounts go to the kept
                                    ' debit row.
                                    If dtPreview.Rows(row)("Cost Category").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CostCategory").Value = dtPreview.Rows(row)("Cost Category").ToString
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    If dtPreview.Rows(row)("Cost Centre").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CostCentre").Value = dtPreview.Rows(row)("Cost Centre").ToString
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    If dtPreview.Rows(row)("CC Debit").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        DRCCTransAmount = DRCCTransAmount + DRCCAmount + Convert.ToDouble(dtPreview.Rows(row)("CC Debit").ToString)
                                        ' DebitCount has already been increased for this merged
                                        ' row, so row - DebitCount + 1 is the kept debit row.
                                        SF_PS.dgv_PreviewData.Rows(row - DebitCount + 1).Cells("CCDebit").Value = Convert.ToDouble(DRCCTransAmount)
                                        Ary_Row2DeleteInCC.Remove(CC_OldValue)
                                        If CCCentre = dtPreview.Rows(row)("Cost Centre").ToString Then 'for deleting duplicate rows for >2 multiple Cost centres
                                        Else
                                            Dim lrow As Integer = row
                                            If Ary_Row2DeleteInCC.Contains(lrow) Then

                                            Else
                                                Ary_Row2DeleteInCC.Add(row)

                                            End If

                                        End If

                                    End If
                                Catch ex As Exception

                                End Try
                                Try

                                    If dtPreview.Rows(row)("CC Credit").ToString <> "" Then
                                        SF_PS.CCAvailable = True

                                        CRCCTransAmount = CRCCTransAmount + CRCCAmount + Convert.ToDouble(dtPreview.Rows(row)("CC Credit").ToString)
                                        ' On the payment side the CC credit total is also written
                                        ' to the kept debit row, found through DebitCount.
                                        ' CRCCTransAmount restarts only when the credit block
                                        ' starts a new kept credit row.
                                        SF_PS.dgv_PreviewData.Rows(row - DebitCount + 1).Cells("CCCredit").Value = Convert.ToDouble(CRCCTransAmount)
                                    End If
                                Catch ex As Exception

                                End Try

                            Else
                                Try
                                    If dtPreview.Rows(row)("Cost Category").ToString <> "" Then
                                        ' Payment starting rows record category, centre and
                                        ' amounts just as receipt starting rows do. Only the field
                                        ' that adds the row to the keep list differs.
                                        SF_PS.CCAvailable = True
                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CostCategory").Value = dtPreview.Rows(row)("Cost Category").ToString
                                        CCCategory = dtPreview.Rows(row)("Cost Category").ToString

                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    If dtPreview.Rows(row)("Cost Centre").ToString <> "" Then
                                        SF_PS.CCAvailable = True
                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CostCentre").Value = dtPreview.Rows(row)("Cost Centre").ToString
                                        CCCentre = dtPreview.Rows(row)("Cost Centre").ToString
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    If dtPreview.Rows(row)("CC Debit").ToString <> "" Then
                                        SF_PS.CCAvailable = True
                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CCDebit").Value = dtPreview.Rows(row)("CC Debit").ToString
                                        DRCCAmount = Convert.ToDouble(dtPreview.Rows(row)("CC Debit").ToString)
                                        ' On the payment side a split start is recorded from CC
                                        ' Debit, whereas on the receipt side it is recorded from
                                        ' CC Credit.
                                        Ary_Row2DeleteInCC.Add(row)
                                        CC_OldValue = row
                                    End If
                                Catch ex As Exception

                                End Try
                                Try

                                    If dtPreview.Rows(row)("CC Credit").ToString <> "" Then
                                        SF_PS.CCAvailable = True
                                        ' CC Credit on a payment starting row is copied and
                                        ' remembered in CRCCAmount, but it does not add the row to
                                        ' the keep list.
                                        SF_PS.dgv_PreviewData.Rows(row).Cells("CCCredit").Value = dtPreview.Rows(row)("CC Credit").ToString
                                        CRCCAmount = Convert.ToDouble(dtPreview.Rows(row)("CC Credit").ToString)

                                    End If
                                Catch ex As Exception

                                End Try

                            End If

                        End If

                    Else
                        ' Without cost-centre merging, the CC fields are copied row by row. Any
                        ' non-blank value marks CCAvailable, so the CC headers turn red.
                        If chk_CostCentreDetails.Checked = False Then

                            Try
                                If dtPreview.Rows(row)("Cost Category").ToString = Nothing Then

                                Else
                                    ' Unlike the merging branches, this path writes CC values to
                                    ' the row itself and never touches the keep list, so it has no
                                    ' effect on which rows the deletion pass removes.
                                    SF_PS.CCAvailable = True

                                    SF_PS.dgv_PreviewData.Rows(row).Cells("CostCategory").Value = dtPreview.Rows(row)("Cost Category").ToString

                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                If dtPreview.Rows(row)("Cost Centre").ToString = Nothing Then

                                Else
                                    SF_PS.CCAvailable = True

                                    SF_PS.dgv_PreviewData.Rows(row).Cells("CostCentre").Value = dtPreview.Rows(row)("Cost Centre").ToString

                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                If dtPreview.Rows(row)("CC Debit").ToString = Nothing Then

                                Else
                                    SF_PS.CCAvailable = True

                                    SF_PS.dgv_PreviewData.Rows(row).Cells("CCDebit").Value = dtPreview.Rows(row)("CC Debit").ToString

                                End If
                            Catch ex As Exception

                            End Try
                            Try
                                If dtPreview.Rows(row)("CC Credit").ToString = Nothing Then

                                Else
                                    SF_PS.CCAvailable = True

                                    SF_PS.dgv_PreviewData.Rows(row).Cells("CCCredit").Value = dtPreview.Rows(row)("CC Credit").ToString

                                End If
                            Catch ex As Exception

                            End Try


                        End If
                    End If


                    Try
                        ' A non-blank bill-wise field marks BWAvailable, which controls the red
                        ' bill-wise headers after the loop.
                        If dtPreview.Rows(row)("Bill Type").ToString = Nothing Then

                        Else
                            SF_PS.BWAvailable = True
                            ' Bill-wise fields are copied per row and never merged. Bill details
                            ' on a merged row vanish with it when the deletion pass removes it.
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BillType").Value = dtPreview.Rows(row)("Bill Type").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Ref Name").ToString = Nothing Then

                        Else
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("RefName").Value = dtPreview.Rows(row)("Ref Name").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Credit Period").ToString = Nothing Then

                        Else
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("CreditPeriod").Value = dtPreview.Rows(row)("Credit Period").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("BW Debit").ToString = Nothing Then

                        Else
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BWDebit").Value = dtPreview.Rows(row)("BW Debit").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("BW Credit").ToString = Nothing Then

                        Else
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BWCredit").Value = dtPreview.Rows(row)("BW Credit").ToString

                        End If

                    Catch ex As Exception

                    End Try

                    ' The value runs from 0 to Rows.Count - 1, which stays within the Maximum set
                    ' before the loop.
                    ProgressBar1.Value = row
                    UpdatePBar()
                Next

                'Delete the merged rows, except those kept for Cost Category / Cost Centre
                Try

                    ' Deletion goes from the highest index down, so removing a row never shifts an
                    ' index still waiting to be removed. Indexes are matched against the
                    ' cost-centre keep list as text.
                    Ary_Row2Delete.Sort()

                    ' Example: a queue of 3, 4 and 7, with 4 on the keep list, removes row 7,
                    ' skips row 4, then removes row 3. Row 3 is still at index 3 when its turn
                    ' comes, because only higher rows were removed first. An exception ends the
                    ' pass and leaves any remaining queued rows in the preview.
                    For delIndex As Integer = Ary_Row2Delete.Count - 1 To 0 Step -1
                        Dim cRow_2Del As String = Ary_Row2Delete(delIndex).ToString
                        Dim isCCRow As Boolean = False
                        For ccIndex As Integer = 0 To Ary_Row2DeleteInCC.Count - 1
                            Dim cArrayRowNo As String = Ary_Row2DeleteInCC(ccIndex).ToString
                            If cRow_2Del = cArrayRowNo Then
                                isCCRow = True
                                Exit For

                            End If
                        Next
                        If Not isCCRow Then
                            SF_PS.dgv_PreviewData.Rows.RemoveAt(Ary_Row2Delete(delIndex))
                        End If
                    Next


                Catch ex As Exception

                End Try

                ' Required column headers are shown in red. Column lookups are by name, so one
                ' missing name throws and skips the remaining headers in this Try group.
                Try
                    With SF_PS.dgv_PreviewData.Columns("SlNo")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("TrDate")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("VchType")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("VchNumber")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("Debit")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("Credit")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With


                    With SF_PS.dgv_PreviewData.Columns("TransType")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("LedgerName")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With


                Catch ex As Exception

                End Try
                Try
                    ' CC and bill-wise headers turn red only when at least one row supplied such a
                    ' value.
                    If SF_PS.CCAvailable Then
                        With SF_PS.dgv_PreviewData.Columns("CostCategory")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With

                        With SF_PS.dgv_PreviewData.Columns("CostCentre")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("CCDebit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("CCCredit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                    End If
                Catch ex As Exception

                End Try
                Try
                    If SF_PS.BWAvailable Then
                        With SF_PS.dgv_PreviewData.Columns("BillType")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With

                        With SF_PS.dgv_PreviewData.Columns("BillRefName")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("BWDebit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("BWCredit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("CreditPeriod")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                    End If
                Catch ex As Exception

                End Try

                ' The bar is hidden before the modal preview opens, because nothing in this method
                ' moves it while the dialog is open.
                ProgressBar1.Visible = False


                ' ShowDialog blocks, so everything after it runs only once the preview closes.
                SF_PS.ShowDialog()


                ' Excel screen updating and alerts are restored after the preview closes, whatever
                ' state the preview left them in.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                If closeform = True Then
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' Close is requested from inside this click handler. The handler keeps running
                    ' afterwards, so the workbook save and duplicate check below still happen
                    ' after the form closes.
                    Me.Close()
                End If

            Catch ex As Exception

            End Try

        ElseIf Chk_RctPymt_TotalMultipleTransInSigleRow.Checked = False Then

            ' One-to-one mode: there is no sort, no merging and no row removal, so every source
            ' row appears in the preview.
            Try
                ' These checks repeat the merging body's checks word for word and in the same
                ' order. Changing one set means changing the other.
                If rb_ImportBankStatement.Checked = True And txt_BrowsePath.Text = "" Then
                    MessageBox.Show("Please import the Sales format.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf TabControl1.SelectedTab.Name = "Input" Then
                    MessageBox.Show("Please click on convert data.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf TabControl1.SelectedTab.Name = "TabPage2" Then
                    If dgv_SalesData.Rows.Count = 0 Then
                        MessageBox.Show("No data available to preview.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If

                Dim SF_PS As Frm_PreviewServices
                Dim sno As Integer
                Dim i As Integer
                Try
                    If Chk_ISOptional.Checked Then
                        IsOptionalValue = True
                    End If
                Catch ex As Exception

                End Try
                ' No sort follows PreviewData in this body, so rows reach the preview in the order
                ' PreviewData produced them, for every voucher type.
                PreviewData()
                If dtPreview.Rows.Count = 0 Then
                    MessageBox.Show("No data available. Please select correct options to preview vouchers", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                EndPrb()
                ProgressBar1.Visible = True


                ' The preview form is prepared as in the merging body: statistics grid, data type,
                ' sheet name from the voucher types, TransType column, ledger source, shared
                ' dtPreview and file name.
                SF_PS = New Frm_PreviewServices
                SF_PS.DataGridView1 = dgv_Statistics
                SF_PS.TypeOfData = "ReceiptPayment"
                Try

                    If chk_Receipts.Checked And chk_Payments.Checked = False Then
                        SF_PS.RctPymt_ShtName = "ReceiptVch"
                    ElseIf chk_Receipts.Checked = False And chk_Payments.Checked Then
                        SF_PS.RctPymt_ShtName = "PaymentVch"
                    ElseIf chk_Receipts.Checked And chk_Payments.Checked Then
                        SF_PS.RctPymt_ShtName = "RctPymtVch"
                    End If

                Catch ex As Exception

                End Try

                If SF_PS.TypeOfData = "ReceiptPayment" Then
                    SF_PS.dgv_PreviewData.Columns("TransType").Visible = True
                End If
                If chk_LoadTallyData.Checked Then
                    SF_PS.Loadtallydata = True
                Else
                    SF_PS.Loadtallydata = False
                End If

                SF_PS.dtpreviewdata = dtPreview

                SF_PS.rb_Manual.Checked = True
                SF_PS.LedgerColforExcel()

                Try
                    SF_PS.txt_FileName.Text = txt_CompanyName.Text
                Catch ex As Exception

                End Try

                sno = 0


                sno = 1


                ProgressBar1.Maximum = dtPreview.Rows.Count
                ' Rows are preallocated here too. Without merging, each grid row keeps its index
                ' to the end.
                For rowCount As Integer = 0 To dtPreview.Rows.Count - 1
                    SF_PS.dgv_PreviewData.Rows.Add()
                Next

                i = 0

                For row As Integer = 0 To dtPreview.Rows.Count - 1
                    i = i + 1

                    Try

                        If dtPreview.Rows(row)("SlNo").ToString <> "" Then
                            ' In this mode the SlNo cell takes the source SlNo, not the voucher
                            ' number.
                            SF_PS.dgv_PreviewData.Rows(row).Cells("SlNo").Value = dtPreview.Rows(row)("SlNo").ToString
                        End If
                    Catch ex As Exception

                    End Try


                    Try

                        If dtPreview.Rows(row)("Date").ToString <> "" Then
                            Dim dateconvert As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Date").ToString)
                            Dim newFormat As Date = New Date(dateconvert.Year, dateconvert.Month, dateconvert.Day).Date

                            SF_PS.dgv_PreviewData.Rows(row).Cells("TrDate").Value = newFormat.ToString(SystemDateFormat)

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(row)("LedgerName").ToString <> "" Then
                            ' The ledger check mirrors the merging body, but no DRVal or CRVal is
                            ' kept, because nothing here compares ledgers between rows.
                            If SF_PS.rb_LoadTallyData.Checked Then

                                If SF_PS.ListofLedgers.Contains(dtPreview.Rows(row)("LedgerName").ToString) Then
                                    SF_PS.dgv_PreviewData.Rows(row).Cells("Led_Name").Value = dtPreview.Rows(row)("LedgerName").ToString
                                Else
                                    MessageBox.Show("Ledgers not available in Tally. Please make sure the ledgers are created.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    SF_PS.rb_Manual.Checked = True
                                    SF_PS.dgv_PreviewData.Rows(row).Cells("Led_Name").Value = dtPreview.Rows(row)("LedgerName").ToString
                                End If
                            Else 'On selection of radio button Manual, do not load ledger names from tally

                                SF_PS.dgv_PreviewData.Rows(row).Cells("Led_Name").Value = dtPreview.Rows(row)("LedgerName").ToString

                            End If
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("VchType").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("VchType").Value = dtPreview.Rows(row)("VchType").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("VchNumber").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("VchNumber").Value = dtPreview.Rows(row)("VchNumber").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Debit").ToString <> "" Then
                            ' Debit and Credit are copied as text without conversion, so blank
                            ' amounts stay empty instead of throwing.
                            SF_PS.dgv_PreviewData.Rows(row).Cells("Debit").Value = dtPreview.Rows(row)("Debit").ToString

                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Credit").ToString <> "" Then
                            ' Credit is also copied as text, so both amount cells in this mode
                            ' hold strings, while the merging body stores Doubles in them.
                            SF_PS.dgv_PreviewData.Rows(row).Cells("Credit").Value = dtPreview.Rows(row)("Credit").ToString

                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Narration").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("Narration").Value = dtPreview.Rows(row)("Narration").ToString

                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("LedgerWiseNarration").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("LedgerWiseNarration").Value = dtPreview.Rows(row)("LedgerWiseNarration").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        ' When no Trans Type column is selected, the TransType mapping is skipped
                        ' entirely.
                        If cb_TransType.SelectedItem = Nothing Then
                        ElseIf cb_TransType.SelectedItem <> "" Or cb_TransType.SelectedItem <> "----Select the column----" Or cb_TransType.SelectedItem <> Nothing Then
                            Dim trans As String
                            ' Mapping to the fixed transaction type names is the same as in the
                            ' merging body, including both spellings of the DD / PO value.
                            trans = LCase(dtPreview.Rows(row)("Trans Type").ToString) 'Description For Other Formats

                            If trans = "atm" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "ATM"
                            ElseIf trans = "cash" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Cash"
                            ElseIf trans = "cheque" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Cheque"
                            ElseIf trans = "card" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Card"
                            ElseIf trans = "ecs" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "ECS"
                            ElseIf trans = "electronic cheque" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Electronic Cheque"
                            ElseIf trans = "electronic dd / po" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Electronic DD / PO"
                            ElseIf trans = "electronic dd/po" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Electronic DD / PO"
                            ElseIf trans = "same bank transfer" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Same Bank Transfer"
                            ElseIf trans = "others" Then
                                SF_PS.dgv_PreviewData.Rows(row).Cells("TransType").Value = "Others"
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                    Try

                        If dtPreview.Rows(row)("Value Date").ToString <> "" Then
                            Dim dateconvert As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Value Date").ToString)
                            Dim newFormat As Date = New Date(dateconvert.Year, dateconvert.Month, dateconvert.Day).Date

                            SF_PS.dgv_PreviewData.Rows(row).Cells("ValueDate").Value = newFormat.ToString(SystemDateFormat)

                        End If
                    Catch ex As Exception

                    End Try

                    Try

                        If dtPreview.Rows(row)("Instrument Date").ToString <> "" Then
                            Dim InstrumentDate As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Instrument Date").ToString)

                            Dim InstrumentDateTime As Date = New Date(InstrumentDate.Year, InstrumentDate.Month, InstrumentDate.Day).Date
                            SF_PS.dgv_PreviewData.Rows(row).Cells("InstrumentDate").Value = InstrumentDateTime.ToString(SystemDateFormat)
                        End If


                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Cheque No").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("ChequeNo").Value = dtPreview.Rows(row)("Cheque No").ToString
                        End If
                    Catch ex As Exception

                    End Try


                    Try
                        ' Sales Ref No fills ReferenceNo here and SalesRefNo further down, as in
                        ' the merging body.
                        If dtPreview.Rows(row)("Sales Ref No").ToString <> "" Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("ReferenceNo").Value = dtPreview.Rows(row)("Sales Ref No").ToString

                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(row)("Place Of Supply").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("PlaceOfSupply").Value = dtPreview.Rows(row)("Place Of Supply").ToString
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(row)("Party Name").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("PartyLedgerName").Value = dtPreview.Rows(row)("Party Name").ToString
                        End If

                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(row)("Buyer Name").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BuyerName").Value = dtPreview.Rows(row)("Buyer Name").ToString
                        End If


                    Catch ex As Exception

                    End Try
                    Try

                        If dtPreview.Rows(row)("Value Date").ToString <> Nothing Then
                            Dim dateconvert As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Value Date").ToString)
                            Dim newFormat As Date = New Date(dateconvert.Year, dateconvert.Month, dateconvert.Day).Date

                            SF_PS.dgv_PreviewData.Rows(row).Cells("ValueDate").Value = newFormat.ToString(SystemDateFormat)
                        End If

                    Catch ex As Exception

                    End Try

                    Try

                        If dtPreview.Rows(row)("Instrument Date").ToString <> Nothing Then
                            Dim InstrumentDate As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Instrument Date").ToString)

                            Dim InstrumentDateTime As Date = New Date(InstrumentDate.Year, InstrumentDate.Month, InstrumentDate.Day).Date
                            SF_PS.dgv_PreviewData.Rows(row).Cells("InstrumentDate").Value = InstrumentDateTime.ToString(SystemDateFormat)
                        End If


                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Sales Ref No").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("SalesRefNo").Value = dtPreview.Rows(row)("Sales Ref No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Entered By").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("EnteredBy").Value = dtPreview.Rows(row)("Entered By").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Inst No").ToString <> Nothing Then
                            ' As in the merging body, Inst No is copied after Cheque No and
                            ' replaces it when both are present.
                            SF_PS.dgv_PreviewData.Rows(row).Cells("ChequeNo").Value = dtPreview.Rows(row)("Inst No").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Bill Due Date").ToString <> Nothing Then
                            Dim BilldueDate As Date = CurrentDate_For_Date_format(dtPreview.Rows(row)("Bill Due Date").ToString)

                            Dim BilldueDateTime As Date = New Date(BilldueDate.Year, BilldueDate.Month, BilldueDate.Day).Date
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BillDueDate").Value = BilldueDateTime.ToString(SystemDateFormat)

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("GSTIN").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("GSTIN").Value = dtPreview.Rows(row)("GSTIN").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("GST Registration Type").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("GSTRegisterationType").Value = dtPreview.Rows(row)("GST Registration Type").ToString
                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(row)("PAN").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("PAN").Value = dtPreview.Rows(row)("PAN").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("VAT TIN No").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("VATTINNo").Value = dtPreview.Rows(row)("VAT TIN No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("CST No").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("CSTNo").Value = dtPreview.Rows(row)("CST No").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Address1").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("Address").Value = dtPreview.Rows(row)("Address1").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Country").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("Country").Value = dtPreview.Rows(row)("Country").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("State Name").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("StateName").Value = dtPreview.Rows(row)("State Name").ToString
                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Place Of Supply").ToString <> Nothing Then
                            SF_PS.dgv_PreviewData.Rows(row).Cells("PlaceOfSupply").Value = dtPreview.Rows(row)("Place Of Supply").ToString
                        End If

                    Catch ex As Exception

                    End Try

                    ' Cost-centre values are copied as they stand. No split merging happens in
                    ' this mode.
                    Try
                        If dtPreview.Rows(row)("Cost Category").ToString <> Nothing Then
                            SF_PS.CCAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("CostCategory").Value = dtPreview.Rows(row)("Cost Category").ToString
                        End If

                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Cost Centre").ToString <> Nothing Then
                            SF_PS.CCAvailable = True

                            SF_PS.dgv_PreviewData.Rows(row).Cells("CostCentre").Value = dtPreview.Rows(row)("Cost Centre").ToString

                        End If
                    Catch ex As Exception

                    End Try

                    Try
                        If dtPreview.Rows(row)("CC Debit").ToString <> Nothing Then
                            SF_PS.CCAvailable = True

                            SF_PS.dgv_PreviewData.Rows(row).Cells("CCDebit").Value = dtPreview.Rows(row)("CC Debit").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("CC Credit").ToString <> Nothing Then
                            SF_PS.CCAvailable = True

                            SF_PS.dgv_PreviewData.Rows(row).Cells("CCCredit").Value = dtPreview.Rows(row)("CC Credit").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        ' Bill-wise values set BWAvailable exactly as in the merging body, which
                        ' decides whether the bill-wise headers turn red.
                        If dtPreview.Rows(row)("Bill Type").ToString <> Nothing Then
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BillType").Value = dtPreview.Rows(row)("Bill Type").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Ref Name").ToString <> Nothing Then
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("RefName").Value = dtPreview.Rows(row)("Ref Name").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("Credit Period").ToString <> Nothing Then
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("CreditPeriod").Value = dtPreview.Rows(row)("Credit Period").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("BW Debit").ToString <> Nothing Then
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BWDebit").Value = dtPreview.Rows(row)("BW Debit").ToString

                        End If
                    Catch ex As Exception

                    End Try
                    Try
                        If dtPreview.Rows(row)("BW Credit").ToString <> Nothing Then
                            SF_PS.BWAvailable = True
                            SF_PS.dgv_PreviewData.Rows(row).Cells("BWCredit").Value = dtPreview.Rows(row)("BW Credit").ToString

                        End If

                    Catch ex As Exception

                    End Try

                    ' Progress moves once per source row, since no row is merged or removed in
                    ' this mode.
                    ProgressBar1.Value = row
                    UpdatePBar()
                Next

                Try
                    With SF_PS.dgv_PreviewData.Columns("SlNo")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("TrDate")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("VchType")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("VchNumber")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("Debit")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("Credit")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With

                    With SF_PS.dgv_PreviewData.Columns("TransType")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With
                    With SF_PS.dgv_PreviewData.Columns("LedgerName")
                        .HeaderCell.Style.ForeColor = Color.Red
                    End With

                Catch ex As Exception

                End Try
                Try
                    If SF_PS.CCAvailable Then
                        With SF_PS.dgv_PreviewData.Columns("CostCategory")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With

                        With SF_PS.dgv_PreviewData.Columns("CostCentre")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("CCDebit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("CCCredit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                    End If
                Catch ex As Exception

                End Try
                Try
                    If SF_PS.BWAvailable Then
                        With SF_PS.dgv_PreviewData.Columns("BillType")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With

                        With SF_PS.dgv_PreviewData.Columns("BillRefName")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("BWDebit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("BWCredit")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                        With SF_PS.dgv_PreviewData.Columns("CreditPeriod")
                            .HeaderCell.Style.ForeColor = Color.Red
                        End With
                    End If
                Catch ex As Exception

                End Try

                ProgressBar1.Visible = False
                Try

                    ' Alerts and screen updates are turned off while row 1 of the active sheet is
                    ' selected and its headers renamed. They are turned back on only after the
                    ' preview closes.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The merging body does not turn these off itself. Here both stay off until
                    ' the lines after ShowDialog turn them back on.
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    ' The rename acts on whichever sheet is active at this point, because no sheet
                    ' is selected first.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                    Try

                        ' xlWhole renames only cells whose whole text is the compact name,
                        ' ignoring case. Each rename has its own Try, so one failure does not stop
                        ' the others.
                        Globals.ThisAddIn.Application.Selection.Replace(What:="CostCategory", Replacement:="Cost Category", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                    Try

                        Globals.ThisAddIn.Application.Selection.Replace(What:="CostCentre", Replacement:="Cost Centre", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                    Try

                        Globals.ThisAddIn.Application.Selection.Replace(What:="CCDebit", Replacement:="CC Debit", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                    Try

                        Globals.ThisAddIn.Application.Selection.Replace(What:="CCCredit", Replacement:="CC Credit", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Catch ex As Exception

                    End Try
                    ' Columns are refitted after renaming because the spaced header names are
                    ' longer.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    ' Selecting A1 clears the whole-row selection before the preview opens.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ex As Exception

                End Try


                ' The preview opens with Excel alerts and screen updating still off from the
                ' rename block above.
                SF_PS.ShowDialog()


                ' After the preview closes, both settings are switched back on, undoing the
                ' changes made before the rename.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                If closeform = True Then
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Me.Close()
                End If

            Catch ex As Exception

            End Try
        End If

        ' This runs after either mode finishes, including when its body failed and was caught.
        Try

            Try
                ' If finalsheetname cannot be selected, only the selection is skipped and the save
                ' still runs.
                Globals.ThisAddIn.Application.Worksheets(finalsheetname).Select()
            Catch ex As Exception

            End Try

            ' The workbook is saved before the duplicate voucher number check. The check's result
            ' does not change the flow here.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            If Duplicate_Voucher_Number_Validation(finalsheetname) = False Then
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>False when a voucher number of the voucher sheet is used by more than one voucher.</summary>
    Private Function Duplicate_Voucher_Number_Validation(ByVal sheetName As String) As Boolean
        ' The sheet name is passed through unchanged, and the answer from
        ' AccountingVoucherSheets.NoDuplicateVoucherNumbers is returned as it is. This wrapper
        ' adds no checks of its own.
        Return AccountingVoucherSheets.NoDuplicateVoucherNumbers(sheetName)
    End Function

End Class
