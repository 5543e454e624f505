' Builds a ten-row summary of the statement grid in dgv_Statistics: the transaction count, the
' first and last transaction and value dates, debit and credit counts and sums, and the number of
' blank rows. The grid is first copied into a DataTable so that the counts can fall back to
' DataTable.Compute and the blank-row test can scan ItemArray. Each figure is computed in its own
' Try with an empty Catch, so a failure leaves that variable at its default (0 or Date.MinValue)
' and the remaining figures are still shown.
Imports System.Data.OleDb

Partial Public Class Frm_ServiceConvertData_SingleRow
    Inherits System.Windows.Forms.Form

    Protected Sub GetStatistics()

        ' Rows are later addressed by fixed indexes 0 to 9, so without this clear the labels would
        ' overwrite old rows and the newly added rows would stay empty.
        dgv_Statistics.Rows.Clear()

        Dim iTrCount As Integer
        ' Any date whose query throws keeps Date.MinValue, and that value is what gets displayed.
        Dim dtmTrDateMax, dtmTrDateMin, dtmValueDateMax, dtmValueDateMin As Date
        Dim i_DrCount, i_CrDtl As Integer

        Dim dblDebitAmt As Double = 0
        Dim dblCreditAmt As Double = 0

        Dim TotBlankRowsIncluded As Integer

        Dim dt As New DataTable

        ' Columns added by name only are String-typed, which is why the Compute filters below
        ' compare against ''.
        For Each col_d As DataGridViewColumn In dgv_BankStatementTemplateStructure.Columns
            dt.Columns.Add(col_d.Name)
            dt.Columns(col_d.Name).Caption = col_d.HeaderText
        Next

        For Each dg_row As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows
            Dim dr As DataRow = dt.NewRow

            For Each col_d As DataColumn In dt.Columns

                ' SlNo is left as DBNull in the copy, so it never stops a row from being counted
                ' as blank.
                If col_d.ColumnName = "SlNo" Then
                Else
                    dr(col_d.ColumnName) = dg_row.Cells(col_d.ColumnName).Value
                End If
            Next

            dt.Rows.Add(dr)
        Next

        Try
            ' This counts every grid row, including blank ones.
            iTrCount = dgv_BankStatementTemplateStructure.Rows.Count
        Catch ex As Exception

        End Try

        Try
            ' Convert.ToDateTime turns a Nothing cell into Date.MinValue, which can pull the
            ' minimums down, while unparsable text throws and leaves the variable unset.
            dtmTrDateMax = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Select Convert.ToDateTime(r.Cells("TrDate").Value)).Max
        Catch ex As Exception

        End Try

        Try
            dtmTrDateMin = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Select Convert.ToDateTime(r.Cells("TrDate").Value)).Min
        Catch ex As Exception

        End Try


        Try
            dtmValueDateMax = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Select Convert.ToDateTime(r.Cells("ValueDate").Value)).Max
        Catch ex As Exception

        End Try

        Try
            dtmValueDateMin = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Select Convert.ToDateTime(r.Cells("ValueDate").Value)).Min
        Catch ex As Exception

        End Try

        Try
            Try
                i_DrCount = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Where Convert.ToDouble(r.Cells("DebitAmt").Value) <> 0).Count
            Catch ex As Exception
                ' The fallback counts any non-empty text, so a cell holding "0" is counted here
                ' although the first path would skip it.
                i_DrCount = Convert.ToInt32(dt.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' "))
            End Try
        Catch ex As Exception

        End Try

        Try
            Try
                ' The same parse is used as for the count; if any cell fails, the whole sum is
                ' redone through CellToDouble.
                dblDebitAmt = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Let a = Convert.ToDouble(r.Cells("DebitAmt").Value) Select a).Sum
            Catch ex As Exception
                dblDebitAmt = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Let a = CellToDouble(r.Cells("DebitAmt").Value) Select a).Sum
            End Try
        Catch ex As Exception

        End Try

        Try
            Try
                ' Same two-step approach as the debit count, applied to CreditAmt.
                i_CrDtl = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Where Convert.ToDouble(r.Cells("CreditAmt").Value) <> 0).Count
            Catch ex As Exception
                i_CrDtl = Convert.ToInt32(dt.Compute("COUNT([CreditAmt])", "[CreditAmt] <> '' "))
            End Try
        Catch ex As Exception

        End Try
        Try
            Try
                ' Same two-step approach as the debit sum, applied to CreditAmt.
                dblCreditAmt = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Let a = Convert.ToDouble(r.Cells("CreditAmt").Value) Select a).Sum
            Catch ex As Exception
                dblCreditAmt = (From r As DataGridViewRow In dgv_BankStatementTemplateStructure.Rows Let a = CellToDouble(r.Cells("CreditAmt").Value) Select a).Sum
            End Try
        Catch ex As Exception

        End Try

        Try
            For i As Integer = 0 To dt.Rows.Count - 1
                Dim lst As New List(Of Object)(dt.Rows(i).ItemArray)
                ' Drops Nothing, DBNull and whitespace-only items, so an empty list means that
                ' every copied cell was blank.
                lst.RemoveAll(Function(x) x Is Nothing OrElse x Is DBNull.Value OrElse x.ToString().Trim() = "")

                If lst.Count = 0 Then
                    TotBlankRowsIncluded += 1
                End If
            Next
        Catch ex As Exception

        End Try

        ' Each label row is appended and then filled by index, so the display order is fixed; an
        ' exception part-way leaves the later rows unfilled.
        Try
            '---------------------------------No Of Transactions---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(0).Cells("Col1").Value = "No. Of Transactions"
            dgv_Statistics.Rows.Item(0).Cells("Col2").Value = iTrCount

            '---------------------------------Transactions Begin Date---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(1).Cells("Col1").Value = "Trans. Begin Date"
            ' All four dates use GlobalVariable1.SystemDateFormat, so unset dates appear as the
            ' formatted Date.MinValue.
            dgv_Statistics.Rows.Item(1).Cells("Col2").Value = dtmTrDateMin.ToString(GlobalVariable1.SystemDateFormat)

            '---------------------------------Transactions End Date---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(2).Cells("Col1").Value = "Trans. End Date"
            dgv_Statistics.Rows.Item(2).Cells("Col2").Value = dtmTrDateMax.ToString(GlobalVariable1.SystemDateFormat)

            '---------------------------------Value Begin Date---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(3).Cells("Col1").Value = "Value Begin Date"
            dgv_Statistics.Rows.Item(3).Cells("Col2").Value = dtmValueDateMin.ToString(GlobalVariable1.SystemDateFormat)

            '---------------------------------Value End Date---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(4).Cells("Col1").Value = "Value End Date"
            dgv_Statistics.Rows.Item(4).Cells("Col2").Value = dtmValueDateMax.ToString(GlobalVariable1.SystemDateFormat)

            '---------------------------------No. of Debits(Withdrawals)---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(5).Cells("Col1").Value = "No. of Debits (Withdrawals)"
            dgv_Statistics.Rows.Item(5).Cells("Col2").Value = i_DrCount

            '---------------------------------Sum of Debits(Withdrawals)---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(6).Cells("Col1").Value = "Sum of Debits (Withdrawals)"
            ' N2 adds group separators and two decimals; for example, 12345.5 shows as 12,345.50
            ' under a culture that uses comma grouping.
            dgv_Statistics.Rows.Item(6).Cells("Col2").Value = dblDebitAmt.ToString("N2")

            '---------------------------------No. of Credits(Deposits)---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(7).Cells("Col1").Value = "No. of Credits (Deposits)"
            dgv_Statistics.Rows.Item(7).Cells("Col2").Value = i_CrDtl

            '---------------------------------Sum of Credits(Deposits)---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(8).Cells("Col1").Value = "Sum of Credits (Deposits)"
            dgv_Statistics.Rows.Item(8).Cells("Col2").Value = (dblCreditAmt).ToString("N2")

            '---------------------------------No. Of Blank Rows---------------------------------
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows.Item(9).Cells("Col1").Value = "No. Of Blank Rows"
            dgv_Statistics.Rows.Item(9).Cells("Col2").Value = TotBlankRowsIncluded

            ' Styling and auto-sizing are applied after all the values are set, so the column
            ' widths fit the final text.
            dgv_Statistics.Columns("Col2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Statistics.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgv_Statistics.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        Catch ex As Exception

        End Try


    End Sub
End Class
