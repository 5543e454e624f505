' Turns the active Excel worksheet into sales vouchers. convertData_Multiple copies the used rows
' below a header row into datatab. One of three conversion routines, chosen by the transaction
' layout, then fills dgv_SalesData from datatab through the column mappings picked in the combo
' boxes. PreviewData expands each grid row into debit and credit lines in dtPreview, and reads
' nothing but dgv_SalesData, so a conversion must run first. MappedValue, MappedLedger and
' AmountOf turn a mapping into trimmed cell text, a ledger name or a number, with blanks and
' unreadable values becoming "" or 0. removetranswithoutDebitCreditDate_Mulitple is a separate
' cleanup that deletes worksheet rows in place.
Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes rows from the active sheet itself, below the header row StartRowNo, that lack a
    ''' usable date or amount. The header row is never touched because the loop stops at StartRowNo
    ''' + 1.
    ''' </summary>
    Public Sub removetranswithoutDebitCreditDate_Mulitple(ByVal StartRowNo As Integer)
        Try
            Dim RowStart As Integer = 0
            RowStart = StartRowNo

            ' cb_SelectDate must have a selection; otherwise ToString throws and the outer Catch
            ' ends the method with nothing deleted.
            Dim DatesColName As String = cb_SelectDate.SelectedItem.ToString()
            Dim DebitColNo As Integer = 0
            Dim CreditColNo As Integer = 0
            Dim DatesColNo As Integer = 0
            Dim RowCount As Integer = 0
            Dim RowCurrent As Integer = 0

            Try

            Catch ex As Exception

            End Try
            Try

            Catch ex As Exception

            End Try
            Try
                ' Match with type 0 looks for the exact header text in the whole header row, so
                ' the 1-based position it returns is the sheet column number. A missing header
                ' makes Match throw and leaves DatesColNo at 0.
                DatesColNo = Globals.ThisAddIn.Application.WorksheetFunction.Match(DatesColName, Globals.ThisAddIn.Application.ActiveSheet.Rows(RowStart), 0)

            Catch ex As Exception

            End Try
            RowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Rows.Count is a count of used rows, not a row number; two are added so the bottom-up
            ' walk begins at or below the last data row when the used range starts near row 1.
            RowCount = RowCount + 2

            RowCurrent = 1
            RowCurrent = StartRowNo
            RowCurrent = RowCurrent + 1
            Try

                ' Walking bottom-up means a deletion only shifts rows already checked, so no row
                ' is skipped. For example, deleting row 8 moves row 9 up, but row 9 was visited
                ' before it.
                For RowCurrent = RowCount To RowCurrent Step -1

                    Dim DebitStr As String = ""
                    Dim CreditStr As String = ""
                    Dim DateStr As String = ""
                    ' A cell with no value gives Nothing, which Trim turns into "".
                    DebitStr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCurrent, DebitColNo).Value)
                    CreditStr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCurrent, CreditColNo).Value)
                    DateStr = Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(RowCurrent, DatesColNo).Value)
                    ' In VB a String compared with Nothing is compared with "", so both tests are
                    ' the same check that the date cell is not blank.
                    If DateStr <> Nothing Or DateStr <> "" Then
                        Dim objDate As DateTime

                        ' Text that does not convert leaves objDate at its default DateTime, the
                        ' value the next test compares against.
                        Try

                            objDate = DateStr
                        Catch ex As Exception

                        End Try

                        If objDate = "#12:00:00 AM#" Then
                            Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()
                        Else
                            ' A row whose debit and credit are both blank or "0" carries no amount
                            ' and is removed.
                            If ((DebitStr = "" Or DebitStr = Nothing Or DebitStr = "0") And (CreditStr = "" Or CreditStr = Nothing Or CreditStr = "0")) Then
                                Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()
                            Else


                                ' A filled debit is checked first. The credit is tested for a
                                ' number only when the debit is blank, so a numeric debit keeps
                                ' the row whatever the credit holds.
                                If DebitStr <> "" Or DebitStr <> Nothing Then
                                    If IsNumeric(DebitStr) Then


                                    Else
                                        Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()
                                    End If
                                ElseIf CreditStr <> "" Or CreditStr <> Nothing Then
                                    If IsNumeric(CreditStr) Then


                                    Else
                                        Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()

                                    End If
                                End If

                            End If
                        End If
                    Else
                        ' A blank date cell removes the row without looking at the amounts.
                        Globals.ThisAddIn.Application.ActiveSheet.rows(RowCurrent).entirerow.delete()
                    End If
                Next
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies the worksheet rows below row startRowNum into datatab, one list of cell texts per row
    ''' across the used range's columns. StartcolNum only seeds a local, and reading always begins
    ''' at column 1.
    ''' </summary>
    Protected Sub convertData_Multiple(ByVal startRowNum As Integer, ByVal StartcolNum As Integer)

        Try


            ' Each call advances the shared counter pintMultiple and shows it on ProgressBar1.
            pintMultiple += 1
            ProgressBar1.Value = pintMultiple
            UpdatePBar()
            Dim ColumnCount As Integer = 0
            ColumnCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count



            Dim totalDateCol As Integer = 0
            Dim totalDateRow As Integer = 0
            Dim DateRow As Integer = 0
            Dim totalRowCount As Integer = 0


            totalDateCol = StartcolNum
            totalDateRow = startRowNum
            DateRow = totalDateRow
            Dim totalFieldCount As Integer = ColumnCount
            ' UsedRange.Row + Rows.Count - 1 is the absolute last used row; a used range starting
            ' at row 3 with 10 rows ends at row 12.
            totalRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1

            Dim objArray As New List(Of String)
            ' The header row itself is not copied.
            totalDateRow += 1

            For r As Integer = totalDateRow To totalRowCount
                objArray.Clear()
                For i As Integer = 1 To ColumnCount


                    Dim objstr As String = Nothing
                    Dim getvalue As String = ""
                    Try
                        ' An empty cell gives Nothing here, which the whitespace test below treats
                        ' as blank.
                        getvalue = Globals.ThisAddIn.Application.ActiveSheet.Cells(r, i).Value

                    Catch ex As Exception

                    End Try
                    Try


                        ' A cell whose text equals a datatab column name marks a repeated header
                        ' row. The row is cleared and the column loop is left, so that row is
                        ' never added.
                        If datatab.Columns.Contains(getvalue) Then
                            objArray.Clear()
                            Exit For

                        End If
                    Catch ex As Exception

                    End Try

                    Try

                        objArray.Add(getvalue)
                    Catch ex As Exception

                    End Try
                Next

                Try
                    ' Rows emptied as headers, or holding only blanks, are skipped.
                    If objArray.Count <> 0 Then
                        If (objArray.All(Function(x) String.IsNullOrWhiteSpace(x))) Then

                        Else
                            ' Values line up with datatab's columns by position. An array longer
                            ' than the column list makes Rows.Add throw, and the Catch drops only
                            ' that row.
                            datatab.Rows.Add(objArray.ToArray())

                        End If
                    End If

                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Shows the mapping layout of the chosen transaction type on TabPage3 and prepares its grids:
    ''' the amount-column grid for multiple columns, the rate-wise ledger grids for multiple rows.
    ''' </summary>
    Protected Sub SelectTypes()
        Try
            ' Exactly one layout is shown; the final Else covers the multiple-columns choice, when
            ' neither of the first two buttons is checked.
            If rb_SingleTrans.Checked = True Then
                ShowEntryLayout(Grp_SingleEntry)
            ElseIf rb_MultipleRows.Checked = True Then
                ShowEntryLayout(grp_MultipleRowsEntry)
                grp_AutoMultiple.Visible = rb_AutoEntry.Checked
                ' The presence of column "GSTSalesLedger" marks a grid already built, so returning
                ' to the tab does not add its columns twice.
                If dgv_SegrgatedDataCGSTSGST.Columns.Contains("GSTSalesLedger") = False Then GetledgersForSegregated("CGSTSGST")
                If dgv_SegrgatedDataIGST.Columns.Contains("GSTSalesLedger") = False Then GetledgersForSegregated("IGST")
            Else
                ShowEntryLayout(grp_MultipleColumnsEntry)
                ' The "AmountType" column plays the same role, so the amount-column grid is built
                ' only once.
                If dgv_MutlipleColumnsEntry.Columns.Contains("AmountType") = False Then GetcolumnForMultipleEntry()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>The cell of the sheet column chosen in a combo box; "" when none is chosen.</summary>
    Private Function MappedValue(ByVal dr As DataRow, ByVal cb As ComboBox) As String
        Try
            If cb.SelectedItem Is Nothing Then Return ""
            Dim colName As String = cb.SelectedItem.ToString()
            ' The placeholder item counts as no choice.
            If colName = "" Or colName = "----Select the column----" Then Return ""
            ' A chosen column that is missing from the row's table gives "", the same as no
            ' choice; any exception also falls through to "".
            If dr.Table.Columns.Contains(colName) Then Return dr(colName).ToString().Trim()
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' The ledger of a tax or charge line, as the configuration saves it: from a column, the
    ''' amount column's own header, or the name typed in.
    ''' </summary>
    Private Function MappedLedger(ByVal dr As DataRow, ByVal optColumn As CheckBox, ByVal cbLedger As ComboBox, ByVal optHeader As CheckBox, ByVal cbAmt As ComboBox, ByVal txtLedger As TextBox) As String
        ' A ledger-name column wins over the header option, which wins over the typed name. For
        ' example, with only the header option set and cb_CrAmt on "Sales 18%", every row gets
        ' ledger "Sales 18%".
        If optColumn.Checked = True Then Return MappedValue(dr, cbLedger)
        If optHeader.Checked = True AndAlso cbAmt.SelectedItem IsNot Nothing Then Return cbAmt.SelectedItem.ToString()
        ' The typed name is also used when the header option is checked but no amount column is
        ' chosen.
        Return txtLedger.Text.Trim()
    End Function

    Private Function AmountOf(ByVal text As String) As Double
        Dim amt As Double = 0
        ' TryParse uses the current culture and accepts group separators, so "1,250.50" gives
        ' 1250.5 under an English culture. Blank or non-numeric text gives 0, which callers treat
        ' as no line.
        If Not Double.TryParse(text, amt) Then amt = 0
        Return amt
    End Function

    ''' <summary>Party, voucher, bill, cost-centre and item fields of one source row.</summary>
    Private Sub FillCommonCells(ByVal row As DataGridViewRow, ByVal dr As DataRow, ByVal slNo As Integer)
        ' Every cell name written here must be a column of dgv_SalesData. There is no Try in this
        ' method, so an unknown name throws to the caller's Catch.
        row.Cells("SlNo").Value = slNo
        If RB_Date.Checked = True Then
            ' A fixed date from the picker overrides the date column for every row.
            row.Cells("TrDate").Value = DTP_Date_Column_Value.Value.ToShortDateString()
        Else
            row.Cells("TrDate").Value = MappedValue(dr, cb_SelectDate)
        End If
        row.Cells("VchNumber").Value = MappedValue(dr, cb_VchNumber)
        If RB_VoucherType.Checked = True Then
            ' Likewise, a fixed Tally voucher type overrides the voucher-type column.
            row.Cells("VchType").Value = Cbo_Conect2TallyVchType.Text
        Else
            row.Cells("VchType").Value = MappedValue(dr, cb_VchType)
        End If
        row.Cells("PartyName").Value = MappedValue(dr, cb_LedgerName)
        Dim map As New Dictionary(Of String, ComboBox) From {
            {"TransType", cb_TransType}, {"PartyLedgerName", cb_PartyName}, {"BuyerName", cb_BuyerName},
            {"ValueDate", cb_ValueDate}, {"SalesRefNo", cb_SalesRefNo}, {"EnteredBy", cb_EnteredBy},
            {"InstNo", cb_InstNo}, {"BillDueDate", cb_BillDueDate}, {"GSTIN", cb_GSTIN}, {"GSTRegType", cb_GSTRegType},
            {"PAN", cb_Pan}, {"VATTinNo", cb_VatTinNo}, {"CSTNo", cb_CSTNo}, {"Address1", cb_Address1},
            {"Country", cb_Country}, {"StateName", cb_StateName}, {"PlaceOfSupply", cb_PlaceOfSupply},
            {"CostCategory", cb_Category}, {"CostCentre", cb_CostCentre}, {"CCDebit", cb_CCDebit}, {"CCCredit", cb_CCCredit},
            {"BillType", cb_BillType}, {"BillRefName", cb_RefName}, {"BWDebit", cb_BWDebit}, {"BWCredit", cb_BWCredit},
            {"BillCreditPeriod", cb_CreditPeriod}, {"ItemName", cb_ItemName}, {"Quantity", cb_Qty}, {"Rate", cb_Rate},
            {"UOM", cb_UOM}, {"ItemLedger", cb_LedgerItem}, {"Godown", cb_Godown}, {"Narration", cb_Narration},
            {"LedgerWiseNarration", Cbo_LedgerWiseNarration}}
        ' Fields with no column chosen get "".
        For Each kv As KeyValuePair(Of String, ComboBox) In map
            row.Cells(kv.Key).Value = MappedValue(dr, kv.Value)
        Next
    End Sub

    ''' <summary>
    ''' Writes one grid row per source row of a single-transaction sheet: the GST sales ledger and
    ''' its amount, each tax and charge ledger with its amount, and the party's total as the debit.
    ''' </summary>
    Protected Sub addDataToDataGridView(ByVal dtSource As System.Data.DataTable)
        Try
            ' Clearing first makes each call rebuild the grid entirely from dtSource.
            dgv_SalesData.Rows.Clear()
            Dim slNo As Integer = 0
            ' Each slot is read as: item 0 the amount column, item 1 "dr" or not, item 2 a ledger
            ' name or the column holding ledger names, and item 3 saying which of those item 2 is.
            Dim slots As String()() = GlobalVariable1.AdditionalLedgerSlots()
            For Each dr As DataRow In dtSource.Rows
                Dim row As DataGridViewRow = dgv_SalesData.Rows(dgv_SalesData.Rows.Add())
                slNo += 1
                FillCommonCells(row, dr, slNo)
                Dim total As Double = 0
                row.Cells("GSTSales").Value = MappedLedger(dr, chk_GSTSalesOPtion, cb_GSTSales, chk_GSTSalesasHeader, cb_CrAmt, txt_GSTSales)
                ' The sales amount is written even when it is 0, unlike the tax and charge lines
                ' below.
                row.Cells("CreditAmount").Value = AmountOf(MappedValue(dr, cb_CrAmt))
                total += row.Cells("CreditAmount").Value
                ' Each entry holds the grid ledger cell, the grid amount cell, then the five
                ' controls MappedLedger takes, in its order. Item 5 is also the amount column read
                ' for the line.
                Dim taxes As New List(Of Object()) From {
                    New Object() {"IGSTLedger", "IGST", chk_IGSTOPtion, cb_IGSTLedger, chk_IGSTAsLedger, cb_IGSTAmt, txt_IGSTLedger},
                    New Object() {"CGSTLedger", "CGST", chk_CGSTOption, cb_CGSTLedger, chk_CGSTasHeader, cb_CGSTAmt, txt_CGSTLedger},
                    New Object() {"SGSTLedger", "SGST", chk_SGSTOption, cb_SGSTLedger, chk_SGSTAsLedger, cb_SGSTAmt, txt_SGSTLedger},
                    New Object() {"CessLedger", "Cess", chk_OthersOption, cb_CessLedger, chk_CessAsHeader, cb_CessAmt, txt_CessLedger},
                    New Object() {"RoundOffLedger", "RoundOff", chk_roundoffOption, cb_roundoffLedger, chk_roundoffAsHeader, cb_roundoffAmt, txt_RoundOffLedger},
                    New Object() {"DiscountLedger", "Discount", chk_discountOption, cb_discountLedger, chk_discountAsHeader, cb_discountAmt, txt_DiscountLedger}}
                For Each t As Object() In taxes
                    Dim amt As Double = AmountOf(MappedValue(dr, t(5)))
                    ' With a zero amount, the ledger and amount cells stay empty, so PreviewData
                    ' posts nothing for that tax.
                    If amt = 0 Then Continue For
                    row.Cells(t(0)).Value = MappedLedger(dr, t(2), t(3), t(4), t(5), t(6))
                    row.Cells(t(1)).Value = amt
                    ' A discount lowers what the party owes; every other line adds to it.
                    total += If(t(1) = "Discount", -amt, amt)
                Next
                ' The ten additional ledgers the dialog stored: a Cr ledger adds to what the party owes, a Dr one takes off.
                For n As Integer = 1 To 10
                    Dim s As String() = slots(n - 1)
                    ' A slot with no amount column, or one absent from the sheet, is skipped.
                    If s(0) = "" OrElse Not dtSource.Columns.Contains(s(0)) Then Continue For
                    Dim amt As Double = AmountOf(dr(s(0)).ToString())
                    If amt = 0 Then Continue For
                    row.Cells("Ledger" & n).Value = If(s(3) = "columnwithledgernames", dr(s(2)).ToString().Trim(), s(2))
                    row.Cells("LedgerAmt" & n).Value = amt
                    total += If(s(1) = "dr", -amt, amt)
                Next
                ' Worked example: sales 1000, CGST 90, SGST 90, discount 50 and a Cr additional
                ' ledger of 20 give 1000 + 90 + 90 - 50 + 20 = 1150.
                row.Cells("DebitAmt").Value = total
                Try
                    ' Clamping to Maximum keeps a long sheet from pushing the bar past its end.
                    ProgressBar1.Value = Math.Min(ProgressBar1.Maximum, ProgressBar1.Value + 1)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Reads the active sheet into datatab and converts it, one voucher per row.</summary>
    Protected Sub ConvertExcelToDataTable_SingleTransType()
        Try
            ' Only the rows are cleared, so datatab keeps the columns that convertData_Multiple
            ' fills by position and uses to spot header rows.
            datatab.Rows.Clear()
            If chk_RemoveUnwantedRows.Checked = True Then Remove_Empty_Rows_Mulitple(1)
            ' Row 1 is taken as the header, so data is read from row 2.
            convertData_Multiple(1, 1)
            addDataToDataGridView(datatab)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Multiple rows per voucher: each source row is one sales line of the voucher its number
    ''' names. The GST ledgers come from the rate-wise grids (auto) or the single-entry ledger
    ''' settings (manual); the party's debit is the voucher's total, carried on its first row.
    ''' </summary>
    Protected Sub ConvertExcelToDataTable_MultipleTransType_Auto()
        Try
            datatab.Rows.Clear()
            If chk_RemoveUnwantedRows.Checked = True Then Remove_Empty_Rows_Mulitple(1)
            convertData_Multiple(1, 1)
            dgv_SalesData.Rows.Clear()
            Dim slNo As Integer = 0
            Dim firstRowOfVch As DataGridViewRow = Nothing
            Dim lastVch As String = Nothing
            For Each dr As DataRow In datatab.Rows
                Dim row As DataGridViewRow = dgv_SalesData.Rows(dgv_SalesData.Rows.Add())
                Dim vchNo As String = MappedValue(dr, cb_VchNumber)
                ' SlNo advances whenever the voucher number differs from the previous row's, so
                ' only consecutive rows share a voucher. Numbers A, A, B, A give SlNo 1, 1, 2, 3.
                If firstRowOfVch Is Nothing OrElse vchNo <> lastVch Then slNo += 1
                FillCommonCells(row, dr, slNo)
                Dim sales As Double = AmountOf(MappedValue(dr, cb_GSTSalesAmt2))
                Dim igst As Double = AmountOf(MappedValue(dr, cb_IGSTAmt2))
                Dim cgst As Double = AmountOf(MappedValue(dr, cb_CGSTAmt2))
                Dim sgst As Double = AmountOf(MappedValue(dr, cb_SGSTAmt2))
                Dim cess As Double = AmountOf(MappedValue(dr, cb_CessAmt2))
                row.Cells("CreditAmount").Value = sales
                If rb_AutoEntry.Checked = True Then
                    ' The rate of the row picks the ledgers of the rate-wise row holding that rate.
                    Dim seg As DataGridViewRow = Nothing
                    ' A row with IGST looks up its rate in the IGST grid; any other row uses the
                    ' CGST/SGST grid.
                    Dim segGrid As DataGridView = If(igst <> 0, dgv_SegrgatedDataIGST, dgv_SegrgatedDataCGSTSGST)
                    Dim rate As String = MappedValue(dr, If(igst <> 0, cb_ColumnToSegragateIGST, cb_ColumnToSegragateCGSTSGST))
                    For Each sr As DataGridViewRow In segGrid.Rows
                        Dim rateCell As DataGridViewCell = If(segGrid.Columns.Contains("Rate"), sr.Cells("Rate"), sr.Cells(0))
                        ' Rates are compared as numbers, so "18" in the sheet matches "18.00" in
                        ' the grid. The first matching grid row wins.
                        If rateCell.Value IsNot Nothing AndAlso AmountOf(rateCell.Value.ToString()) = AmountOf(rate) Then
                            seg = sr
                            Exit For
                        End If
                    Next
                    ' When no grid row has the rate, the ledger cells stay blank while the amounts
                    ' below are still written.
                    If seg IsNot Nothing Then
                        row.Cells("GSTSales").Value = seg.Cells("GSTSalesLedger").Value
                        If igst <> 0 Then row.Cells("IGSTLedger").Value = seg.Cells("IGSTRateLedger").Value
                        If cgst <> 0 Then row.Cells("CGSTLedger").Value = seg.Cells("CGSTRateLedger").Value
                        If sgst <> 0 Then row.Cells("SGSTLedger").Value = seg.Cells("SGSTRateLedger").Value
                        If cess <> 0 Then row.Cells("CessLedger").Value = seg.Cells("CessLedger").Value
                    End If
                Else
                    row.Cells("GSTSales").Value = MappedLedger(dr, chk_GSTSalesOPtion, cb_GSTSales, chk_GSTSalesasHeader, cb_GSTSalesAmt2, txt_GSTSales)
                    If igst <> 0 Then row.Cells("IGSTLedger").Value = MappedLedger(dr, chk_IGSTOPtion, cb_IGSTLedger, chk_IGSTAsLedger, cb_IGSTAmt2, txt_IGSTLedger)
                    If cgst <> 0 Then row.Cells("CGSTLedger").Value = MappedLedger(dr, chk_CGSTOption, cb_CGSTLedger, chk_CGSTasHeader, cb_CGSTAmt2, txt_CGSTLedger)
                    If sgst <> 0 Then row.Cells("SGSTLedger").Value = MappedLedger(dr, chk_SGSTOption, cb_SGSTLedger, chk_SGSTAsLedger, cb_SGSTAmt2, txt_SGSTLedger)
                    If cess <> 0 Then row.Cells("CessLedger").Value = MappedLedger(dr, chk_OthersOption, cb_CessLedger, chk_CessAsHeader, cb_CessAmt2, txt_CessLedger)
                End If
                If igst <> 0 Then row.Cells("IGST").Value = igst
                If cgst <> 0 Then row.Cells("CGST").Value = cgst
                If sgst <> 0 Then row.Cells("SGST").Value = sgst
                If cess <> 0 Then row.Cells("Cess").Value = cess
                ' For example, sales 1000, CGST 90 and SGST 90 give a line total of 1180.
                Dim lineTotal As Double = sales + igst + cgst + sgst + cess
                If firstRowOfVch IsNot Nothing AndAlso vchNo = lastVch Then
                    ' A later line of 500 + 45 + 45 raises the first row's DebitAmt from 1180 to
                    ' 1770. That cell was set when its row started the voucher, so its Value is
                    ' never Nothing here.
                    firstRowOfVch.Cells("DebitAmt").Value = AmountOf(firstRowOfVch.Cells("DebitAmt").Value.ToString()) + lineTotal
                    ' PreviewData posts nothing for an empty ledger, so clearing the party here
                    ' leaves one party debit per voucher.
                    row.Cells("PartyName").Value = Nothing
                Else
                    row.Cells("DebitAmt").Value = lineTotal
                    firstRowOfVch = row
                End If
                lastVch = vchNo
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Multiple columns per row: every amount column listed in dgv_MutlipleColumnsEntry becomes
    ''' one ledger line (Ledger1..10) of the row's voucher, under the ledger named beside it; the
    ''' party's debit is their total, with discounts taken off.
    ''' </summary>
    Protected Sub ConvertExcelToDataTable_Multiple_Column_TransType_Auto()
        Try
            datatab.Rows.Clear()
            If chk_RemoveUnwantedRows.Checked = True Then Remove_Empty_Rows_Mulitple(1)
            convertData_Multiple(1, 1)
            dgv_SalesData.Rows.Clear()
            Dim slNo As Integer = 0
            For Each dr As DataRow In datatab.Rows
                Dim row As DataGridViewRow = dgv_SalesData.Rows(dgv_SalesData.Rows.Add())
                slNo += 1
                FillCommonCells(row, dr, slNo)
                Dim total As Double = 0
                Dim n As Integer = 0
                For Each mr As DataGridViewRow In dgv_MutlipleColumnsEntry.Rows
                    ' The new-row placeholder and mapping rows with no amount column chosen are
                    ' skipped.
                    If mr.IsNewRow OrElse mr.Cells("AmountColumns").Value Is Nothing Then Continue For
                    Dim colName As String = mr.Cells("AmountColumns").Value.ToString()
                    If Not datatab.Columns.Contains(colName) Then Continue For
                    Dim amt As Double = AmountOf(dr(colName).ToString())
                    ' Only the grid's Ledger1 to Ledger10 cells exist, so non-zero columns after
                    ' the tenth are dropped. Zero amounts never use a slot.
                    If amt = 0 OrElse n >= 10 Then Continue For
                    Dim amtType As String = If(mr.Cells("AmountType").Value, "").ToString()
                    ' The discount is stored negative. This lowers the total, and PreviewData
                    ' switches a negative amount to the other side.
                    If amtType = "Discount Amt" Then amt = -amt
                    n += 1
                    ' An empty LedgerName cell falls back to the amount column's own name.
                    row.Cells("Ledger" & n).Value = If(mr.Cells("LedgerName").Value, colName).ToString()
                    row.Cells("LedgerAmt" & n).Value = amt
                    total += amt
                Next
                ' For example, columns Sales 1000, Freight 50 and Discount 30 give 1000 + 50 - 30
                ' = 1020.
                row.Cells("DebitAmt").Value = total
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turns each grid row into voucher lines in dtPreview: the party's debit first, then a credit
    ''' line for the sales ledger and for every tax, charge and additional ledger with an amount.
    ''' Purchases and sales returns post the same lines the other way round. Negative amounts
    ''' change side.
    ''' </summary>
    Protected Sub PreviewData()
        Try
            ' A fresh table is built on each call, so the preview reflects only the current grid.
            dtPreview = New System.Data.DataTable
            For Each c As String In {"SlNo", "Date", "LedgerName", "VchType", "VchNumber", "Debit", "Credit", "Narration", "LedgerWiseNarration",
                "Trans Type", "Party Name", "Buyer Name", "Value Date", "Sales Ref No", "Entered By", "Inst No", "Bill Due Date", "GSTIN",
                "GST Registration Type", "PAN", "VAT TIN No", "CST No", "Address1", "Address2", "Address3", "Country", "State Name",
                "Place Of Supply", "PlaceOfSupply", "MailingName", "StateName", "CountryName", "PartyGSTIN", "Cost Category", "Cost Centre",
                "CC Debit", "CC Credit", "Bill Type", "Ref Name", "Credit Period", "BW Debit", "BW Credit", "Item Name", "Rate",
                "Ledger Item", "UOM", "Quantity", "Godown"}
                dtPreview.Columns.Add(c)
            Next
            ' Purchases and sales returns credit the party and debit the other ledgers (the form is
            ' opened for them with CheckReturnvalue "purchase" or "salesreturn").
            Dim isReturn As Boolean = GlobalVariable1.CheckReturnvalue = "purchase" OrElse GlobalVariable1.CheckReturnvalue = "salesreturn"
            ' Each pair is a grid ledger cell, then its amount cell. The ten LedgerN entries carry
            ' a third item: that additional-ledger slot's "dr" flag.
            Dim pairs As New List(Of String()) From {New String() {"GSTSales", "CreditAmount"}, New String() {"IGSTLedger", "IGST"},
                New String() {"CGSTLedger", "CGST"}, New String() {"SGSTLedger", "SGST"}, New String() {"CessLedger", "Cess"},
                New String() {"RoundOffLedger", "RoundOff"}, New String() {"DiscountLedger", "Discount"},
                New String() {"PackingChargesLedger", "PackingCharges"}}
            Dim slots As String()() = GlobalVariable1.AdditionalLedgerSlots()
            For n As Integer = 1 To 10
                pairs.Add(New String() {"Ledger" & n, "LedgerAmt" & n, slots(n - 1)(1)})
            Next
            For Each row As DataGridViewRow In dgv_SalesData.Rows
                ' The grid's new-row placeholder carries no data.
                If row.IsNewRow Then Continue For
                ' An empty cell reads as "", so Nothing never reaches AmountOf or the comparisons.
                Dim cell = Function(name As String) If(row.Cells(name).Value, "").ToString()
                ' In the single-sheet modes a Purchase or Credit Note row posts the other way round too.
                Dim rowReturn As Boolean = isReturn OrElse (RB_Sales_Purchase.Checked AndAlso cell("VchType") = "Purchase") OrElse (RB_Sales_Return.Checked AndAlso cell("VchType") = "Credit Note")
                ' debitSide True posts the amount as a debit; a negative amount goes to the other side.
                Dim addLine = Sub(ledger As String, amt As Double, debitSide As Boolean, isParty As Boolean)
                                  ' Nothing is posted for an empty ledger or a zero amount. This
                                  ' drops unused tax lines and the party line cleared on later
                                  ' rows of a multi-row voucher.
                                  If ledger = "" OrElse amt = 0 Then Return
                                  If amt < 0 Then
                                      amt = -amt
                                      debitSide = Not debitSide
                                  End If
                                  ' The return flip comes after the negative flip. A sales credit
                                  ' of -20 becomes a debit of 20, and on a return it goes back to
                                  ' a credit of 20.
                                  If rowReturn Then debitSide = Not debitSide
                                  Dim dtr As DataRow = dtPreview.NewRow()
                                  dtr("SlNo") = cell("SlNo") : dtr("Date") = cell("TrDate") : dtr("VchType") = cell("VchType")
                                  dtr("VchNumber") = cell("VchNumber") : dtr("LedgerName") = ledger
                                  dtr(If(debitSide, "Debit", "Credit")) = amt
                                  dtr("Narration") = cell("Narration") : dtr("LedgerWiseNarration") = cell("LedgerWiseNarration")
                                  ' Party details go only on the party line; item and cost-centre
                                  ' details go only on the other lines.
                                  If isParty Then
                                      dtr("Trans Type") = cell("TransType") : dtr("Party Name") = cell("PartyLedgerName")
                                      dtr("Buyer Name") = cell("BuyerName") : dtr("Value Date") = cell("ValueDate")
                                      dtr("Sales Ref No") = cell("SalesRefNo") : dtr("Entered By") = cell("EnteredBy") : dtr("Inst No") = cell("InstNo")
                                      dtr("Bill Due Date") = cell("BillDueDate") : dtr("GSTIN") = cell("GSTIN") : dtr("GST Registration Type") = cell("GSTRegType")
                                      dtr("PAN") = cell("PAN") : dtr("VAT TIN No") = cell("VATTinNo") : dtr("CST No") = cell("CSTNo")
                                      dtr("Address1") = cell("Address1") : dtr("Address2") = cell("Address2") : dtr("Address3") = cell("Address3")
                                      dtr("Country") = cell("Country") : dtr("State Name") = cell("StateName")
                                      dtr("Place Of Supply") = cell("PlaceOfSupply") : dtr("PlaceOfSupply") = cell("PlaceOfSupply")
                                      dtr("MailingName") = cell("MailingName") : dtr("StateName") = cell("StateName")
                                      dtr("CountryName") = cell("Country") : dtr("PartyGSTIN") = cell("GSTIN")
                                      dtr("Bill Type") = cell("BillType") : dtr("Ref Name") = cell("BillRefName") : dtr("Credit Period") = cell("BillCreditPeriod")
                                      dtr("BW Debit") = cell("BWDebit") : dtr("BW Credit") = cell("BWCredit")
                                  Else
                                      dtr("Cost Category") = cell("CostCategory") : dtr("Cost Centre") = cell("CostCentre")
                                      dtr("CC Debit") = cell("CCDebit") : dtr("CC Credit") = cell("CCCredit")
                                      dtr("Item Name") = cell("ItemName") : dtr("Rate") = cell("Rate") : dtr("Ledger Item") = cell("ItemLedger")
                                      dtr("UOM") = cell("UOM") : dtr("Quantity") = cell("Quantity") : dtr("Godown") = cell("Godown")
                                  End If
                                  dtPreview.Rows.Add(dtr)
                              End Sub
                ' The party line is added first, so each voucher's lines in dtPreview start with
                ' its debit.
                addLine(cell("PartyName"), AmountOf(cell("DebitAmt")), True, True)
                For Each p As String() In pairs
                    ' A discount, and an additional ledger stored as "dr", is posted against the sales, on the party's side.
                    addLine(cell(p(0)), AmountOf(cell(p(1))), p(1) = "Discount" OrElse p.Length = 3 AndAlso p(2) = "dr", False)
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
