' Copies the data rows of the active sheet into datatab, then turns each copied row into a pair of
' debit and credit voucher lines in dgv_SalesData. ConvertData_Multiple fills datatab, and
' FillReceiptsAndPayments reads it back, using combo-box choices to find each value's column
' through MappedValue and AmountOf. The three ConvertExcelToDataTable wrappers only choose whether
' receipts, payments or both are written. When no table is passed, FillReceiptsAndPayments clears
' and refills datatab from the sheet itself, so it can run without an earlier ConvertData_Multiple
' call.
#Region "Imports"


Imports Microsoft.Office.Core
Imports WINCER_GRD
Imports System.Data.SqlClient
Imports WINCER_PF
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization

#End Region


Partial Public Class Frm_ConvertRcptAndPymtData


    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Appends to datatab without clearing it, so repeated calls add to the rows already there.
    ''' Values are placed by position, not by header name, and every error is swallowed, so a
    ''' failure simply leaves fewer rows.
    ''' </summary>
    Protected Sub ConvertData_Multiple(ByVal startRowNum As Integer, ByVal StartcolNum As Integer)

        Try

            With Globals.ThisAddIn

                Dim numOfCandidateCols As Integer = 0 ' lastCOlIndex
                numOfCandidateCols = .Application.ActiveSheet.UsedRange.Columns.Count
                Dim firstColmNumOfChamberSet1 As Integer = 0
                Dim rowStartNum As Integer = 0
                Dim HeaderRow123 As Integer = 0
                Dim numOfRows As Integer = 0
                Dim iRows As Integer = 0

                firstColmNumOfChamberSet1 = StartcolNum
                rowStartNum = startRowNum
                HeaderRow123 = rowStartNum
                iRows = numOfCandidateCols

                ' Gives the last used row as an absolute index. For example, a used range that
                ' starts at row 3 and has 10 rows ends at row 12.
                numOfRows = .Application.ActiveSheet.UsedRange.Row + .Application.ActiveSheet.UsedRange.Rows.Count - 1

                Dim listValues As New List(Of String)
                rowStartNum = rowStartNum + 1
                ' The start row is treated as the header, so reading begins on the row after it.
                For kd As Integer = rowStartNum To numOfRows

                    listValues.Clear()
                    ' Each row yields one value per column from the start column to the used
                    ' column count. For example, start column 2 with 6 used columns gives 5
                    ' values.
                    For j As Integer = firstColmNumOfChamberSet1 To numOfCandidateCols
                        Dim cellValue As String = Nothing
                        Dim cellValueTextHtm As String = ""

                        Try
                            ' A failed read leaves "" so the column count stays aligned; an empty
                            ' cell yields Nothing, which counts as blank below.
                            cellValueTextHtm = .Application.ActiveSheet.Cells(kd, j).Value
                        Catch ex As Exception

                        End Try
                        Try
                            listValues.Add(cellValueTextHtm)
                        Catch ex As Exception

                        End Try
                    Next

                    Try

                        If listValues.Count = 0 Then

                        Else
                            ' A row is skipped only when every cell is null, empty or whitespace.
                            If listValues.All(Function(x) String.IsNullOrWhiteSpace(x)) Then

                            Else
                                ' datatab must already exist with at least as many columns as the
                                ' used range; otherwise Add throws and the catch drops the row
                                ' without notice.
                                datatab.Rows.Add(listValues.ToArray)
                            End If

                        End If
                    Catch ex As Exception
                    End Try

                Next

            End With

        Catch ex As Exception


        End Try


    End Sub



    ''' <summary>The cell of the sheet column chosen in a combo box; "" when none is chosen.</summary>
    Private Function MappedValue(ByVal dr As DataRow, ByVal cb As ComboBox) As String
        Try
            ' Returns "" when nothing is chosen, when the placeholder is chosen or when the table
            ' has no such column. Callers can therefore treat "" as "not mapped".
            If cb.SelectedItem Is Nothing Then Return ""
            Dim colName As String = cb.SelectedItem.ToString()
            If colName = "" Or colName = "----Select the column----" Then Return ""
            If dr.Table.Columns.Contains(colName) Then Return dr(colName).ToString().Trim()
        Catch ex As Exception
        End Try
        Return ""
    End Function

    Private Function AmountOf(ByVal text As String) As Double
        Dim amt As Double = 0
        ' Blank or unparsable text such as "abc" becomes 0. The caller then skips that row as
        ' having no amount.
        If Not Double.TryParse(text, amt) Then amt = 0
        Return amt
    End Function

    ''' <summary>
    ''' The two flags passed to FillReceiptsAndPayments choose the kind of voucher. Receipts only is
    ''' True, False; payments only is False, True; and both is True, True.
    ''' </summary>
    Protected Sub ConvertExcelToDataTable_receipts(Optional ByVal dtSource As System.Data.DataTable = Nothing)
        FillReceiptsAndPayments(dtSource, True, False)
    End Sub

    Protected Sub ConvertExcelToDataTable_payments(Optional ByVal dtSource As System.Data.DataTable = Nothing)
        FillReceiptsAndPayments(dtSource, False, True)
    End Sub

    Protected Sub ConvertExcelToDataTable_ReceiptAndpayments(Optional ByVal dtSource As System.Data.DataTable = Nothing)
        FillReceiptsAndPayments(dtSource, True, True)
    End Sub

    ''' <summary>
    ''' Writes two voucher lines per source row: a receipt debits the bank or cash ledger and
    ''' credits the party; a payment debits the party and credits the bank or cash ledger. With
    ''' both kinds, the voucher type column tells them apart, or with two amount columns the one
    ''' holding the amount does. Without a table given, the active sheet is read first.
    ''' </summary>
    Private Sub FillReceiptsAndPayments(ByVal dtSource As System.Data.DataTable, ByVal receipts As Boolean, ByVal payments As Boolean)
        ' Any uncaught error ends the loop silently and keeps the grid rows already written.
        Try
            If dtSource Is Nothing Then
                ' Cleared first so that rows left from earlier calls are not exported twice. The
                ' sheet is then read from row 1, column 1, which is taken as the header.
                datatab.Rows.Clear()
                If chk_RemoveUnwantedRows.Checked = True Then Remove_Empty_Rows_Mulitple(1)
                ConvertData_Multiple(1, 1)
                dtSource = datatab
            End If
            ' The grid is emptied on every call, so it shows only the rows from this call.
            dgv_SalesData.Rows.Clear()
            Dim slNo As Integer = 0
            For Each dr As DataRow In dtSource.Rows
                Dim isReceipt As Boolean = receipts
                Dim amt As Double = AmountOf(MappedValue(dr, cb_Amt1))
                ' With both kinds and rb_MultipleCredit checked, a nonzero first amount marks a
                ' receipt; otherwise the second amount column is read as a payment. With it
                ' unchecked, a voucher type starting with "r" in any case, such as "Receipt",
                ' marks a receipt, and anything else, blank included, marks a payment.
                If receipts And payments Then
                    If rb_MultipleCredit.Checked = True Then
                        isReceipt = (amt <> 0)
                        If Not isReceipt Then amt = AmountOf(MappedValue(dr, cb_Amt2))
                    Else
                        isReceipt = MappedValue(dr, cb_SplitVchTypeCol).ToLower().StartsWith("r")
                    End If
                End If
                ' A zero amount writes no lines. A negative amount swaps the kind, so a receipt of
                ' -500 is written as a payment of 500.
                If amt = 0 Then Continue For
                If amt < 0 Then
                    amt = -amt
                    isReceipt = Not isReceipt
                End If
                Dim bank As String = MappedValue(dr, cb_BankName)
                ' A bank column left unmapped, or a blank bank cell, falls back to the bank name
                ' typed on the form.
                If bank = "" Then bank = txt_BankName.Text.Trim()
                Dim party As String = MappedValue(dr, cb_CrPartyName)
                Dim vchType As String
                ' When Rb_VchType is checked, the combo text itself is the voucher type. Otherwise
                ' the combo names the sheet column that holds the type.
                If Rb_VchType.Checked = True Then
                    vchType = If(isReceipt, Cbo_VchType4Rct.Text, Cbo_VchType4Pymt.Text)
                Else
                    vchType = MappedValue(dr, If(isReceipt, Cbo_VchType4Rct, Cbo_VchType4Pymt))
                End If
                ' Only rows that are written advance the serial number, and both lines of a
                ' voucher share it.
                slNo += 1
                ' The debit line comes first. For a receipt of 500, line one is bank with debit
                ' 500 and credit 0, and line two is party with debit 0 and credit 500.
                For Each debitLine As Boolean In {True, False}
                    Dim row As DataGridViewRow = dgv_SalesData.Rows(dgv_SalesData.Rows.Add())
                    row.Cells("SlNo").Value = slNo
                    If RB_Date.Checked = True Then
                        row.Cells("TrDate").Value = DTP_Date_Column_Value.Value.ToShortDateString()
                    Else
                        row.Cells("TrDate").Value = MappedValue(dr, cb_SelectDate)
                    End If
                    row.Cells("VchNumber").Value = MappedValue(dr, cb_VchNumber)
                    row.Cells("VchType").Value = vchType
                    ' The bank is debited on a receipt, the party on a payment.
                    row.Cells("PartyName").Value = If(debitLine = isReceipt, bank, party)
                    row.Cells("DebitAmt").Value = If(debitLine, amt, 0)
                    row.Cells("CreditAmount").Value = If(debitLine, 0, amt)
                    ' Maps each grid column to the combo that picks its sheet column. A key
                    ' missing from the grid throws at Cells, and the catch below skips only that
                    ' field.
                    Dim map As New Dictionary(Of String, ComboBox) From {
                        {"Narration", cb_Narration}, {"LedgerWiseNarration", Cbo_LedgerWiseNarration}, {"PartyLedgerName", cb_PartyName},
                        {"TransType", cb_TransType}, {"BuyerName", cb_BuyerName}, {"ValueDate", cb_ValueDate}, {"InvoiceNo", cb_SalesRefNo},
                        {"EnteredBy", cb_EnteredBy}, {"InstNo", cb_InstNo}, {"InstrumentDate", Cbo_InstrumentDate},
                        {"BillDueDate", cb_BillDueDate}, {"GSTIN", cb_GSTIN}, {"GSTRegType", cb_GSTRegType}, {"PAN", cb_Pan},
                        {"VATTinNo", cb_VatTinNo}, {"CSTNo", cb_CSTNo}, {"Address1", cb_Address1}, {"Country", cb_Country},
                        {"StateName", cb_StateName}, {"PlaceofSupply", cb_PlaceOfSupply}, {"CostCategory", cb_Category},
                        {"CostCentre", cb_CostCentre}, {"CCDebit", cb_CCDebit}, {"CCCredit", cb_CCCredit}, {"BillType", cb_BillType},
                        {"BillRefName", cb_RefName}, {"BWDebit", cb_BWDebit}, {"BWCredit", cb_BWCredit}, {"BillCreditPeriod", cb_CreditPeriod}}
                    For Each kv As KeyValuePair(Of String, ComboBox) In map
                        Try
                            row.Cells(kv.Key).Value = MappedValue(dr, kv.Value)
                        Catch ex As Exception
                        End Try
                    Next
                Next
                Try
                    ' Moves the bar forward one step per written source row and holds it at
                    ' Maximum, so it never goes out of range.
                    ProgressBar1.Value = Math.Min(ProgressBar1.Maximum, ProgressBar1.Value + 1)
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
