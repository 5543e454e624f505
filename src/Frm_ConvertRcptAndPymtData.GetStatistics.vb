' Summarises the receipt and payment rows held in the sales data grid and writes the results into
' a two-column statistics grid. GetStatistics first copies each grid row into a string-typed
' DataTable. Rows whose cells are all empty are removed from the grid itself rather than copied.
' It then works out a transaction count, a date range, and counts and sums of debits, credits,
' receipts and payments, with receipts and payments split into cash and bank. Each figure is first
' computed from the grid cells; if that throws, it is recomputed from the table copy with filters
' that skip empty or non-numeric text. The finished figures fill twenty fixed rows of
' dgv_Statistics.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Math

Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form


#Region "Class Level Declarations"

#End Region

#Region "Development Category"

#Region "GetStatistics"

    ''' <summary>
    ''' Rebuilds the statistics grid from the current contents of dgv_SalesData. It also changes
    ''' that grid by deleting blank rows, so a second run sees only the rows kept by the first. Most
    ''' failures are swallowed, leaving the affected figure at its default of zero or Date.MinValue.
    ''' </summary>
    Protected Sub GetStatistics()
        ' Cleared first because the figures below are written to fixed row indexes 0 to 19, which
        ' only line up when the grid starts with no statistic rows.
        dgv_Statistics.Rows.Clear()

        ' Columns.Add with only a name creates String columns, so the table holds text copies of
        ' the cell values; this is why the fallback queries below compare against '' and test
        ' IsNumeric instead of relying on numeric types.
        Dim dtSalesStatistics As New DataTable
        For Each col As DataGridViewColumn In dgv_SalesData.Columns
            dtSalesStatistics.Columns.Add(col.Name)
            ' Caption keeps the grid header text next to the internal column name; every lookup
            ' below uses only the name.
            dtSalesStatistics.Columns(col.Name).Caption = col.HeaderText
        Next

        Dim iBlankRows As Integer
        ' ToList takes a snapshot of the rows so that RemoveAt inside the loop does not disturb
        ' the enumeration; row.Index is read at removal time, so it still points at the right row
        ' after earlier removals have shifted later rows up.
        For Each row As DataGridViewRow In dgv_SalesData.Rows.Cast(Of DataGridViewRow).ToList()
            Dim dr As DataRow = dtSalesStatistics.NewRow
            For Each column As DataColumn In dtSalesStatistics.Columns
                ' SlNo is left unset in the copy, so a row whose only content is its serial number
                ' still counts as blank and is removed.
                If column.ColumnName <> "SlNo" Then
                    dr(column.ColumnName) = row.Cells(column.ColumnName).Value
                End If
            Next
            ' Convert DataRow into List
            Dim listOfItemArray As New List(Of Object)(dr.ItemArray)

            ' Create string from list
            Dim txt As String = Nothing
            ' Joining every copied value's text gives an empty string only when each value is
            ' empty or DBNull; for example, values "", DBNull and "0" join to "0" and the row is
            ' kept.
            For Each item In listOfItemArray
                txt = txt & item.ToString()
            Next

            ' Check if string is empty
            If String.IsNullOrEmpty(txt) Then
                ' Blank rows are deleted from the visible grid, not merely skipped, so every later
                ' grid-based figure ignores them as well.
                dgv_SalesData.Rows.RemoveAt(row.Index)
                iBlankRows = iBlankRows + 1
            Else
                ' Only non-blank rows reach the table, so the fallback calculations work on the
                ' same set of rows as the grid-based ones.
                dtSalesStatistics.Rows.Add(dr)
            End If
        Next

        Dim iNoOfTransactions As Integer
        Try
            ' The transaction count is the SlNo of the last grid row, not a row count; if the grid
            ' is empty, the cell is missing or its value is not an integer, the exception is
            ' swallowed and the count stays 0.
            iNoOfTransactions = CInt(dgv_SalesData.Rows(dgv_SalesData.Rows.Count - 1).Cells("SlNo").Value)
        Catch ex As Exception

        End Try

        ' Get Max Date
        Dim trans_date, trans_begin_date As Date
        Try
            ' Every TrDate cell must convert; a single unparsable value makes Max throw and leaves
            ' the end date at Date.MinValue, which is then displayed as is.
            trans_date = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Max(Function(r) Convert.ToDateTime(r.Cells("TrDate").Value))
        Catch ex As Exception

        End Try
        ' Get Min Date
        Try
            ' A TrDate cell holding Nothing converts to Date.MinValue rather than throwing, and
            ' that value then becomes the begin date.
            trans_begin_date = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Min(Function(r) Convert.ToDateTime(r.Cells("TrDate").Value))
        Catch ex As Exception

        End Try

        ' Get Count
        Dim debit_count As Integer
        Try
            Try
                ' A debit is any row whose DebitAmt converts to a non-zero number; Nothing
                ' converts to 0 and is skipped, but an empty string or other text throws and
                ' switches to the table fallback.
                debit_count = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not (Convert.ToDouble(r.Cells("DebitAmt").Value) = 0))
            Catch ex As Exception
                ' The fallback counts every non-empty DebitAmt text, zeros included: "100", "0"
                ' and "" give 2 here. If this also fails, the outer Try leaves debit_count at 0.
                debit_count = Convert.ToInt32(dtSalesStatistics.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' "))
            End Try
        Catch ex1 As Exception

        End Try
        ' Get Sum
        Dim debit_sum As Double
        Try
            Try
                ' Sum converts every cell, so one non-numeric DebitAmt aborts the whole sum and
                ' hands over to the fallback.
                debit_sum = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Sum(Function(r) Convert.ToDouble(r.Cells("DebitAmt").Value))
            Catch ex As Exception
                ' IsNumeric drops empty and textual amounts before converting, so "100", "abc" and
                ' "" sum to 100.
                debit_sum = dtSalesStatistics.AsEnumerable().Where(Function(x) IsNumeric(x("DebitAmt"))).Sum(Function(x) Convert.ToDouble(x("DebitAmt")))
            End Try
        Catch ex1 As Exception

        End Try

        ' Get Receipt Count
        Dim receipt_count As Integer
        Try
            ' VchType is compared as a late-bound Object against the text "Receipt"; receipts are
            ' counted only when DebitAmt is non-zero, while the payment figures further down read
            ' CreditAmount instead.
            receipt_count = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Receipt").Count(Function(r) Not (Convert.ToDouble(r.Cells("DebitAmt").Value) = 0))
        Catch ex As Exception
            ' There is no outer Try around this block, so an exception raised by Compute here
            ' propagates to the caller of GetStatistics instead of being swallowed.
            receipt_count = Convert.ToInt32(dtSalesStatistics.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' and [VchType] = 'Receipt' "))
        End Try
        ' Get Receipt Sum
        Dim receipt_sum As Double
        Try
            receipt_sum = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Receipt").Sum(Function(r) Convert.ToDouble(r.Cells("DebitAmt").Value))
        Catch ex As Exception
            receipt_sum = dtSalesStatistics.AsEnumerable().Where(Function(x) Convert.ToString(x("VchType")) = "Receipt" AndAlso IsNumeric(x("DebitAmt"))).Sum(Function(x) Convert.ToDouble(x("DebitAmt")))
        End Try

        ' Get Cash Receipt Count
        Dim cash_receipt_count As Integer
        Try
            ' Cash receipts are receipts whose PartyName equals "Cash"; the non-short-circuit And
            ' evaluates both comparisons on every row.
            cash_receipt_count = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Receipt" And r.Cells("PartyName").Value = "Cash").Count(Function(r) Not (Convert.ToDouble(r.Cells("DebitAmt").Value) = 0))
        Catch ex As Exception
            cash_receipt_count = Convert.ToInt32(dtSalesStatistics.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' and [VchType] = 'Receipt' and [PartyName] = 'Cash'"))
        End Try
        ' Get Cash Receipt Sum
        Dim cash_receipt_sum As Double
        Try
            cash_receipt_sum = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Receipt" And r.Cells("PartyName").Value = "Cash").Sum(Function(r) Convert.ToDouble(r.Cells("DebitAmt").Value))
        Catch ex As Exception
            cash_receipt_sum = dtSalesStatistics.AsEnumerable().Where(Function(x) Convert.ToString(x("VchType")) = "Receipt" AndAlso Convert.ToString(x("PartyName")) = "Cash" AndAlso IsNumeric(x("DebitAmt"))).Sum(Function(x) Convert.ToDouble(x("DebitAmt")))
        End Try

        ' Get Bank Receipt Count
        Dim bank_receipt_count As Integer
        Try
            ' Bank receipts are every receipt whose PartyName is anything other than "Cash", so on
            ' the grid path cash and bank together cover all receipts: 5 receipts with 2 cash
            ' parties give 3 bank receipts.
            bank_receipt_count = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Receipt" And r.Cells("PartyName").Value <> "Cash").Count(Function(r) Not (Convert.ToDouble(r.Cells("DebitAmt").Value) = 0))
        Catch ex As Exception
            bank_receipt_count = Convert.ToInt32(dtSalesStatistics.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' and [VchType] = 'Receipt' and [PartyName] <> 'Cash'"))
        End Try
        ' Get Bank Receipt Sum
        Dim bank_receipt_sum As Double
        Try
            bank_receipt_sum = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Receipt" And r.Cells("PartyName").Value <> "Cash").Sum(Function(r) Convert.ToDouble(r.Cells("DebitAmt").Value))
        Catch ex As Exception
            bank_receipt_sum = dtSalesStatistics.AsEnumerable().Where(Function(x) Convert.ToString(x("VchType")) = "Receipt" AndAlso Convert.ToString(x("PartyName")) <> "Cash" AndAlso IsNumeric(x("DebitAmt"))).Sum(Function(x) Convert.ToDouble(x("DebitAmt")))
        End Try

        ' Get Payment Count
        Dim payment_count As Integer
        Try
            ' Payments follow the receipt logic but read CreditAmount, counting only amounts that
            ' convert to a non-zero number.
            payment_count = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Payment").Count(Function(r) Not (Convert.ToDouble(r.Cells("CreditAmount").Value) = 0))
        Catch ex As Exception
            payment_count = Convert.ToInt32(dtSalesStatistics.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' and [VchType] = 'Payment' "))
        End Try
        ' Get Payment Sum
        Dim payment_sum As Double
        Try
            payment_sum = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Payment").Sum(Function(r) Convert.ToDouble(r.Cells("CreditAmount").Value))
        Catch ex As Exception
            payment_sum = dtSalesStatistics.AsEnumerable().Where(Function(x) Convert.ToString(x("VchType")) = "Payment" AndAlso IsNumeric(x("CreditAmount"))).Sum(Function(x) Convert.ToDouble(x("CreditAmount")))
        End Try

        ' Get Cash Payment Count
        Dim cash_payment_count As Integer
        Try
            cash_payment_count = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Payment" And r.Cells("PartyName").Value = "Cash").Count(Function(r) Not (Convert.ToDouble(r.Cells("CreditAmount").Value) = 0))
        Catch ex As Exception
            cash_payment_count = Convert.ToInt32(dtSalesStatistics.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' and [VchType] = 'Payment' and [PartyName] = 'Cash'"))
        End Try
        ' Get Cash Payment Sum
        Dim cash_payment_sum As Double
        Try
            cash_payment_sum = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Payment" And r.Cells("PartyName").Value = "Cash").Sum(Function(r) Convert.ToDouble(r.Cells("CreditAmount").Value))
        Catch ex As Exception
            cash_payment_sum = dtSalesStatistics.AsEnumerable().Where(Function(x) Convert.ToString(x("VchType")) = "Payment" AndAlso Convert.ToString(x("PartyName")) = "Cash" AndAlso IsNumeric(x("CreditAmount"))).Sum(Function(x) Convert.ToDouble(x("CreditAmount")))
        End Try

        ' Get Bank Payment Count
        Dim bank_payment_count As Integer
        Try
            bank_payment_count = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Payment" And r.Cells("PartyName").Value <> "Cash").Count(Function(r) Not (Convert.ToDouble(r.Cells("CreditAmount").Value) = 0))
        Catch ex As Exception
            bank_payment_count = Convert.ToInt32(dtSalesStatistics.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' and [VchType] = 'Payment' and [PartyName] <> 'Cash'"))
        End Try
        ' Get Bank Payment Sum
        Dim bank_payment_sum As Double
        Try
            bank_payment_sum = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Where(Function(r) r.Cells("VchType").Value = "Payment" And r.Cells("PartyName").Value <> "Cash").Sum(Function(r) Convert.ToDouble(r.Cells("CreditAmount").Value))
        Catch ex As Exception
            bank_payment_sum = dtSalesStatistics.AsEnumerable().Where(Function(x) Convert.ToString(x("VchType")) = "Payment" AndAlso Convert.ToString(x("PartyName")) <> "Cash" AndAlso IsNumeric(x("CreditAmount"))).Sum(Function(x) Convert.ToDouble(x("CreditAmount")))
        End Try

        ' Get Credit Count
        Dim credit_count As Integer
        Try
            Try
                ' Credits are counted across all rows whatever their VchType, in the same way as
                ' debits, and supply the overall credit figures.
                credit_count = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Count(Function(r) Not (Convert.ToDouble(r.Cells("CreditAmount").Value) = 0))
            Catch ex As Exception
                credit_count = Convert.ToInt32(dtSalesStatistics.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' "))
            End Try
        Catch ex1 As Exception

        End Try
        ' Get Credit Sum
        Dim credit_sum As Double
        Try
            Try
                credit_sum = dgv_SalesData.Rows.Cast(Of DataGridViewRow)().Sum(Function(r) Convert.ToDouble(r.Cells("CreditAmount").Value))
            Catch ex As Exception
                credit_sum = dtSalesStatistics.AsEnumerable().Where(Function(x) IsNumeric(x("CreditAmount"))).Sum(Function(x) Convert.ToDouble(x("CreditAmount")))
            End Try
        Catch ex1 As Exception
            ' Third attempt: sums the table copy directly.
            credit_sum = dtSalesStatistics.AsEnumerable().Sum(Function(x) Convert.ToDouble(x("CreditAmount")))
        End Try

        ' The blank rows were counted as they were removed above.
        Dim blank_columns_count As Integer = iBlankRows
        Try
            Dim txt As String = Nothing
            For i As Integer = 0 To dtSalesStatistics.Rows.Count - 1
                txt = Nothing
                Dim listOfItemArray As New List(Of Object)(dtSalesStatistics.Rows(i).ItemArray)
                For Each item In listOfItemArray
                    txt = txt & item.ToString()
                Next
                If String.IsNullOrEmpty(txt) Then
                    blank_columns_count = blank_columns_count + 1
                End If
            Next
        Catch ex As Exception

        End Try

        ' Any exception while filling the grid is swallowed, leaving whatever statistic rows were
        ' written before it.
        Try

            ' Each Add appends one row, so the fixed indexes used below follow the order of the
            ' Add calls; inserting a new statistic means renumbering every index after it.
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(0).Cells("Col1").Value = "No. Of Transactions"
            dgv_Statistics.Rows(0).Cells("Col2").Value = iNoOfTransactions

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(1).Cells("Col1").Value = "Trans. Begin Date"
            ' Both dates are formatted with SystemDateFormat; if the Min or Max lookup failed, the
            ' default Date.MinValue is what appears.
            dgv_Statistics.Rows(1).Cells("Col2").Value = trans_begin_date.ToString(SystemDateFormat)

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(2).Cells("Col1").Value = "Trans. End Date"
            dgv_Statistics.Rows(2).Cells("Col2").Value = trans_date.ToString(SystemDateFormat)

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(3).Cells("Col1").Value = "Total No. of Debits"
            dgv_Statistics.Rows(3).Cells("Col2").Value = debit_count

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(4).Cells("Col1").Value = "Total Sum of Debits"
            ' Sums are rounded to two places and then formatted with N2, so 1234.567 becomes
            ' 1234.57 and shows as 1,234.57 under a culture that uses comma group separators;
            ' counts are written as plain integers.
            dgv_Statistics.Rows(4).Cells("Col2").Value = Math.Round(debit_sum, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(5).Cells("Col1").Value = "Total No. of Credits"
            dgv_Statistics.Rows(5).Cells("Col2").Value = credit_count

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(6).Cells("Col1").Value = "Total Sum of Credits"
            dgv_Statistics.Rows(6).Cells("Col2").Value = Math.Round(credit_sum, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(7).Cells("Col1").Value = "Total Count of Receipt"
            dgv_Statistics.Rows(7).Cells("Col2").Value = receipt_count

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(8).Cells("Col1").Value = "Sum of Receipt"
            dgv_Statistics.Rows(8).Cells("Col2").Value = Math.Round(receipt_sum, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(9).Cells("Col1").Value = "Count of Cash Receipt"
            dgv_Statistics.Rows(9).Cells("Col2").Value = cash_receipt_count

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(10).Cells("Col1").Value = "Sum of Cash Receipt"
            dgv_Statistics.Rows(10).Cells("Col2").Value = Math.Round(cash_receipt_sum, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(11).Cells("Col1").Value = "Count of Bank Receipt"
            dgv_Statistics.Rows(11).Cells("Col2").Value = bank_receipt_count

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(12).Cells("Col1").Value = "Sum of Bank Receipt"
            dgv_Statistics.Rows(12).Cells("Col2").Value = Math.Round(bank_receipt_sum, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(13).Cells("Col1").Value = "Total Count of Payment"
            dgv_Statistics.Rows(13).Cells("Col2").Value = payment_count

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(14).Cells("Col1").Value = "Sum of Payment"
            dgv_Statistics.Rows(14).Cells("Col2").Value = Math.Round(payment_sum, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(15).Cells("Col1").Value = "Count of Cash Payment"
            dgv_Statistics.Rows(15).Cells("Col2").Value = cash_payment_count

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(16).Cells("Col1").Value = "Sum of Cash Payment"
            dgv_Statistics.Rows(16).Cells("Col2").Value = Math.Round(cash_payment_sum, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(17).Cells("Col1").Value = "Count of Bank Payment"
            dgv_Statistics.Rows(17).Cells("Col2").Value = bank_payment_count

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(18).Cells("Col1").Value = "Sum of Bank Payment"
            dgv_Statistics.Rows(18).Cells("Col2").Value = Math.Round(bank_payment_sum, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(19).Cells("Col1").Value = "No. Of Blank Rows"
            dgv_Statistics.Rows(19).Cells("Col2").Value = blank_columns_count

            ' Col2 is right-aligned so the numbers line up; the two auto-size modes then fit
            ' columns and rows to the contents of all cells.
            dgv_Statistics.Columns("Col2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Statistics.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgv_Statistics.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        Catch ex As Exception

        End Try

    End Sub

#End Region

#End Region

End Class
