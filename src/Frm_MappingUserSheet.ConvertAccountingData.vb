' Converts the active sheet in one pass, after Btn_Ok_Click has checked the required mappings. It
' first maps each header in row 1 to its column number. MappedCol then turns each mapping box into
' one of those numbers, with 0 meaning unmapped. Each data row becomes one or more output lines,
' each an array ordered like the header list. All the lines are copied into a single
' two-dimensional array and written at once to a new sheet placed after the source. Screen
' updating and alerts are switched off here, and Btn_Ok_Click turns them back on.
Partial Public Class Frm_MappingUserSheet
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts the active user sheet, by the columns mapped on the form, into a new sheet of
    ''' voucher lines in the layout the accounting voucher import reads: Date, LedgerName, VchType,
    ''' VchNumber, Debit, Credit, then the voucher details and the inventory, cost centre and
    ''' bill-wise columns that are ticked. Each user row gives one line for a single ledger, a debit
    ''' and a credit line for the debit/credit ledger layout, or the party line plus one line per
    ''' other ledger column (named by its header, on the opposite side) for the multiple layout.
    ''' </summary>
    Private Sub ConvertAccountingData()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Dim Src As Object = Globals.ThisAddIn.Application.ActiveSheet
        ' The count is used below as the last row number, with row 1 taken as the header row and
        ' data read from row 2.
        Dim LastRow As Integer = Src.UsedRange.Rows.Count
        Dim LastCol As Integer = Src.UsedRange.Columns.Count
        Dim Cols As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        For c As Integer = 1 To LastCol
            ' Headers are trimmed and blank ones are skipped. A repeated header keeps its leftmost
            ' column, and because the dictionary ignores case, "Amount" in column C and "amount"
            ' in column F both resolve to 3.
            Dim H As String = CStr(If(Src.Cells(1, c).Value, "")).Trim()
            If H <> "" AndAlso Not Cols.ContainsKey(H) Then Cols(H) = c
        Next

        ' Voucher details: output header and the combo box naming its user column.
        Dim Details As New List(Of KeyValuePair(Of String, ComboBox)) From {
            New KeyValuePair(Of String, ComboBox)("Narration", cb_VoucherNarration),
            New KeyValuePair(Of String, ComboBox)("LedgerWiseNarration", cb_LedgerWiseNarration),
            New KeyValuePair(Of String, ComboBox)("Trans Type", cb_TransType),
            New KeyValuePair(Of String, ComboBox)("Party Name", cb_PartyName),
            New KeyValuePair(Of String, ComboBox)("Buyer Name", cb_BuyerName),
            New KeyValuePair(Of String, ComboBox)("Value Date", cb_ValueDate),
            New KeyValuePair(Of String, ComboBox)("Ref No", cb_RefNo),
            New KeyValuePair(Of String, ComboBox)("Entered By", cb_EnteredBy),
            New KeyValuePair(Of String, ComboBox)("Inst No", cb_InstNo),
            New KeyValuePair(Of String, ComboBox)("Bill Due Date", cb_BillDueDate),
            New KeyValuePair(Of String, ComboBox)("GSTIN", cb_GSTIN),
            New KeyValuePair(Of String, ComboBox)("GST Registration Type", cb_GSTRegType),
            New KeyValuePair(Of String, ComboBox)("PAN", cb_Pan),
            New KeyValuePair(Of String, ComboBox)("VAT TIN No", cb_VatTinNo),
            New KeyValuePair(Of String, ComboBox)("CST No", cb_CSTNo),
            New KeyValuePair(Of String, ComboBox)("Address", cb_Address1),
            New KeyValuePair(Of String, ComboBox)("Address 2", cb_Address2),
            New KeyValuePair(Of String, ComboBox)("Address 3", cb_Address3),
            New KeyValuePair(Of String, ComboBox)("Country", cb_Country),
            New KeyValuePair(Of String, ComboBox)("State Name", cb_StateName),
            New KeyValuePair(Of String, ComboBox)("Place Of Supply", cb_PlaceOfSupply),
            New KeyValuePair(Of String, ComboBox)("Del/Rec Note No", cb_DelRecNoteNo),
            New KeyValuePair(Of String, ComboBox)("Del/Rec Date", cb_DelRecDate),
            New KeyValuePair(Of String, ComboBox)("LR No", cb_LRNo),
            New KeyValuePair(Of String, ComboBox)("Transporter Name/Reason Code", cb_TransporterNameReasonCode),
            New KeyValuePair(Of String, ComboBox)("Destination/Buyer DN Date", cb_DestinationBuyerDNDate),
            New KeyValuePair(Of String, ComboBox)("Order No", cb_OrderNo),
            New KeyValuePair(Of String, ComboBox)("Order Date", cb_OrderDate),
            New KeyValuePair(Of String, ComboBox)("Terms Of Payment", cb_TermsOfPayment),
            New KeyValuePair(Of String, ComboBox)("Terms Of Delivery", cb_TermsOfDelivery),
            New KeyValuePair(Of String, ComboBox)("Batch No", cb_BatchNum),
            New KeyValuePair(Of String, ComboBox)("Invoice No", cb_InvoiceNum),
            New KeyValuePair(Of String, ComboBox)("Invoice Date", cb_InvoiceDate),
            New KeyValuePair(Of String, ComboBox)("B2C Cust Name/Unregistered Dealer/Discount", cb_B2CCustNameUnregisteredDealerDiscount)}
        ' The optional sections are appended after the voucher details, so the order of these
        ' AddRange calls sets their output column order.
        If chk_Inventory.Checked Then
            Details.AddRange({New KeyValuePair(Of String, ComboBox)("Item Name", cb_ItemName),
                              New KeyValuePair(Of String, ComboBox)("UOM", cb_UOM),
                              New KeyValuePair(Of String, ComboBox)("Qty", cb_Qty),
                              New KeyValuePair(Of String, ComboBox)("Rate", cb_Rate),
                              New KeyValuePair(Of String, ComboBox)("Godown", cb_Godown),
                              New KeyValuePair(Of String, ComboBox)("Item Ledger", cb_LedgerItem)})
        End If
        If chk_CostCentre.Checked Then
            Details.AddRange({New KeyValuePair(Of String, ComboBox)("Cost Category", cb_Category),
                              New KeyValuePair(Of String, ComboBox)("Cost Centre", cb_CostCentre),
                              New KeyValuePair(Of String, ComboBox)("CC Debit", cb_CCDebit),
                              New KeyValuePair(Of String, ComboBox)("CC Credit", cb_CCCredit)})
        End If
        If chk_BillWise.Checked Then
            Details.AddRange({New KeyValuePair(Of String, ComboBox)("Bill Type", cb_BillType),
                              New KeyValuePair(Of String, ComboBox)("Ref Name", cb_RefName),
                              New KeyValuePair(Of String, ComboBox)("Credit Period", cb_CreditPeriod),
                              New KeyValuePair(Of String, ComboBox)("BW Debit", cb_BWDebit),
                              New KeyValuePair(Of String, ComboBox)("BW Credit", cb_BWCredit)})
        End If
        ' Only the details whose column is mapped go out.
        Details.RemoveAll(Function(d) MappedCol(d.Value, Cols) = 0)

        ' Details start at index 6, right after these six fixed columns, which is what Line(6 + d)
        ' relies on below. IsOptional, when present, is always the last column.
        Dim Hdr As New List(Of String) From {"Date", "LedgerName", "VchType", "VchNumber", "Debit", "Credit"}
        For Each d In Details
            Hdr.Add(d.Key)
        Next
        If Chk_ISOptional.Checked Then Hdr.Add("IsOptional")

        Dim DateCol As Integer = MappedCol(cb_SelectDate, Cols)
        Dim TypeCol As Integer = MappedCol(cb_VchType, Cols)
        Dim NumCol As Integer = MappedCol(cb_VchNumber, Cols)
        Dim Lines As New List(Of Object())
        For r As Integer = 2 To LastRow
            ' The lambda captures r, so it reads the current row. Column 0 means unmapped and
            ' returns Nothing instead of reading an invalid cell.
            Dim Cell = Function(c As Integer) As Object
                           If c = 0 Then Return Nothing
                           Return Src.Cells(r, c).Value
                       End Function
            Dim VDate As Object = Cell(DateCol)
            ' A row with an empty date produces no lines. Text that IsDate accepts is stored as a
            ' Date value.
            If VDate Is Nothing OrElse CStr(VDate).Trim() = "" Then Continue For
            If IsDate(VDate) Then VDate = CDate(VDate)
            Dim Head As New List(Of Object()) ' ledger, debit, credit
            ' Both lines get the same absolute amount. For example, -500 becomes 500 as a debit on
            ' the debit ledger and 500 as a credit on the credit ledger.
            If rb_DRCRLedger.Checked Then
                Dim Amt As Double = Math.Abs(Val(CStr(If(Cell(MappedCol(cb_DRCRLedgerAmount, Cols)), ""))))
                Head.Add({Cell(MappedCol(cb_DebitLedger, Cols)), Amt, Nothing})
                Head.Add({Cell(MappedCol(cb_CRLedger, Cols)), Nothing, Amt})
            Else
                Dim Dr As Double = 0, Cr As Double = 0
                ' The indicator text is trimmed and upper-cased. Any value starting with C, such
                ' as "cr", makes the amount a credit, and anything else, blank included, makes it
                ' a debit.
                If rb_OneColDrCr.Checked AndAlso rb_DRCR.Checked Then
                    Dim Amt As Double = Math.Abs(Val(CStr(If(Cell(MappedCol(cb_Debit, Cols)), ""))))
                    If CStr(If(Cell(MappedCol(cb_Credit, Cols)), "")).Trim().ToUpper().StartsWith("C") Then Cr = Amt Else Dr = Amt
                ElseIf rb_OneColDrCr.Checked Then
                    ' The sign chooses the side. For example, -250 gives Cr = 250 and Dr = 0,
                    ' while 0 gives Dr = 0 and leaves both sides empty.
                    Dim Amt As Double = Val(CStr(If(Cell(MappedCol(cb_Debit, Cols)), "")))
                    If Amt < 0 Then Cr = -Amt Else Dr = Amt
                Else
                    ' Both sides are stored as absolute values. A blank cell becomes "" and Val
                    ' returns 0.
                    Dr = Math.Abs(Val(CStr(If(Cell(MappedCol(cb_Debit, Cols)), ""))))
                    Cr = Math.Abs(Val(CStr(If(Cell(MappedCol(cb_Credit, Cols)), ""))))
                End If
                If rb_Multiple.Checked Then
                    ' A zero side is written as Nothing, so the output cell stays empty rather
                    ' than showing 0.
                    Head.Add({Cell(MappedCol(cb_PartyLedgerName, Cols)), If(Dr = 0, Nothing, CObj(Dr)), If(Cr = 0, Nothing, CObj(Cr))})
                    For Each Other As Object In chkl_OtherLedgers.CheckedItems
                        Dim c As Integer = 0
                        ' A checked item is matched to a column by its header text. Items with no
                        ' matching header, and rows where the amount is zero, add no line.
                        If Not Cols.TryGetValue(Other.ToString(), c) Then Continue For
                        Dim Amt As Double = Math.Abs(Val(CStr(If(Cell(c), ""))))
                        If Amt = 0 Then Continue For
                        ' Other ledgers take the side opposite the party. If the party has Cr =
                        ' 300, each other ledger goes to debit. When Cr is 0, including when both
                        ' sides are 0, they go to credit.
                        Head.Add({Other.ToString(), If(Cr <> 0, CObj(Amt), Nothing), If(Cr <> 0, Nothing, CObj(Amt))})
                    Next
                Else
                    Head.Add({Cell(MappedCol(cb_LedgerName, Cols)), If(Dr = 0, Nothing, CObj(Dr)), If(Cr = 0, Nothing, CObj(Cr))})
                End If
            End If
            ' Voucher details go only on the first line of each row, which is where h = 0. Later
            ' lines carry only the date, ledger, type, number and amounts.
            For h As Integer = 0 To Head.Count - 1
                Dim Line(Hdr.Count - 1) As Object
                Line(0) = VDate : Line(1) = Head(h)(0) : Line(2) = Cell(TypeCol) : Line(3) = Cell(NumCol)
                Line(4) = Head(h)(1) : Line(5) = Head(h)(2)
                If h = 0 Then
                    For d As Integer = 0 To Details.Count - 1
                        Line(6 + d) = Cell(MappedCol(Details(d).Value, Cols))
                    Next
                    ' When this option is ticked and the cost centre columns are present, the
                    ' mapped CC Debit value is replaced by this line's debit amount.
                    If Chk_Dr_Amt_as_CC_DR.Checked AndAlso Hdr.Contains("CC Debit") Then Line(Hdr.IndexOf("CC Debit")) = Line(4)
                End If
                If Chk_ISOptional.Checked Then Line(Hdr.Count - 1) = "Yes"
                Lines.Add(Line)
            Next
        Next

        ' Row 0 holds the headers and line r goes to row r + 1, so the array has Lines.Count + 1
        ' rows. If no rows qualify, only the header row is written.
        Dim Arr(Lines.Count, Hdr.Count - 1) As Object
        For c As Integer = 0 To Hdr.Count - 1
            Arr(0, c) = Hdr(c)
            For r As Integer = 0 To Lines.Count - 1
                Arr(r + 1, c) = Lines(r)(c)
            Next
        Next
        ' Excel places the added sheet after Src and activates it, so ActiveSheet refers to the
        ' new sheet from here on.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Src)
        Globals.ThisAddIn.Application.ActiveSheet.Name = ListOfSheetNames("MappedVouchers")
        Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
        Sht.Range("A1").Resize(Lines.Count + 1, Hdr.Count).Value = Arr
        Sht.Rows(1).Font.Bold = True
        ' Columns E and F are the Debit and Credit columns, at indices 4 and 5 of the header list.
        Sht.Columns("E:F").Style = "Comma"
        Sht.Columns.AutoFit()
        Sht.Range("A1").Select()
    End Sub

    ''' <summary>
    ''' The user sheet column picked in a mapping box, or 0 when none is picked.
    ''' </summary>
    Private Function MappedCol(ByVal Box As ComboBox, ByVal Cols As Dictionary(Of String, Integer)) As Integer
        ' The selected text is trimmed and looked up through the case-insensitive dictionary. It
        ' returns 0 when nothing is selected or when the text matches no header, and callers treat
        ' 0 as unmapped.
        If Box Is Nothing OrElse Box.SelectedItem Is Nothing Then Return 0
        Dim c As Integer = 0
        If Cols.TryGetValue(Box.SelectedItem.ToString().Trim(), c) Then Return c
        Return 0
    End Function

End Class
