' Summarises the rows of dgv_SalesData into a label-and-value list in dgv_Statistics. A first pass
' copies each grid row into a string-typed DataTable and deletes rows with no content from the
' grid itself, so the later figures, and any code that reads dgv_SalesData afterwards, see the
' trimmed grid. Each amount column is then reduced to a count of non-zero entries and a sum. These
' are read straight from the grid cells and, when a conversion there throws, recomputed from the
' DataTable copy. Ledger totals are split into debit and credit sides by settings held in
' GlobalVariable1, and everything is written into dgv_Statistics in a fixed order, followed by
' rows whose presence also depends on GlobalVariable1. Most steps swallow their own exceptions, so
' a failing figure keeps its default value.
Imports WINCER_TAB


Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the statistics panel from dgv_SalesData. It also deletes blank rows from
    ''' dgv_SalesData itself, so every figure, including the transaction count, reflects the grid
    ''' after that removal.
    ''' </summary>
    Protected Sub GetStatistics()
        ' Clearing first lets the rows below be addressed by fixed indices starting at 0, since
        ' each Rows.Add appends at the next index.
        dgv_Statistics.Rows.Clear()
        Dim TransCount As Integer

        Dim TrEndDate As Date
        Dim TrStartDate As Date
        ' Incremented once per removed row and shown as the last statistics row, so TransCount
        ' plus BlankCount equals the grid's row count before this call; for example, 12 rows with
        ' 2 blank ones give 10 transactions and 2 blank rows.
        Dim BlankCount As Integer
        ' dt is a local working copy of the grid that is discarded when the method returns. It
        ' serves only as the source for the fallback queries and for the multiple-column debit
        ' path further down.
        Dim dt As New DataTable

        ' dt copies the grid's column names, and the cell lookup below depends on them matching.
        ' The columns are added without a type, so they hold strings, and every Compute filter
        ' below compares against ''.
        For Each col As DataGridViewColumn In dgv_SalesData.Columns
            ' Each dt column is named after its grid column, so a grid column named LedgerAmt3 can
            ' be addressed as [LedgerAmt3] in the Compute expressions and as row("LedgerAmt3") in
            ' the LINQ fallbacks.
            dt.Columns.Add(col.Name)
            dt.Columns(col.Name).Caption = col.HeaderText
        Next

        ' The rows are walked from a snapshot list because RemoveAt below changes
        ' dgv_SalesData.Rows while the loop runs. row.Index is read at the moment of removal, so
        ' it reflects the shifted position. With rows A, B and C where A and B are blank, A is
        ' removed at index 0, then B, which has moved to index 0, is removed at 0 as well.
        For Each row As DataGridViewRow In dgv_SalesData.Rows.Cast(Of DataGridViewRow)().ToList()
            ' NewRow gives a detached row with dt's columns, each starting as DBNull, so the
            ' column skipped below keeps DBNull in every copied row.
            Dim dRow As DataRow = dt.NewRow()
            For Each dc As DataColumn In dt.Columns
                ' SlNo is left unset, so a row that holds only its serial number still reads as
                ' blank and is dropped.
                If dc.ColumnName <> "SlNo" Then
                    ' The grid cell is looked up by the same name as the dt column. Because the dt
                    ' column is a String column, a non-string cell value is stored as text, so
                    ' later numeric work on dt has to convert it back.
                    dRow(dc.ColumnName) = row.Cells(dc.ColumnName).Value
                End If
            Next
            ' ItemArray returns a new array of the row's values in column order. The list only
            ' feeds the concatenation loop and does not write back into dRow.
            Dim RowItems As New List(Of Object)(dRow.ItemArray)
            Dim RowText As String = Nothing
            For Each item As Object In RowItems
                ' Unset fields come back from ItemArray as DBNull, whose ToString is empty. A row
                ' is blank only when every copied cell converts to an empty string, so a cell
                ' holding a single space keeps the row.
                RowText &= item.ToString()
            Next
            ' With no columns at all, RowText stays Nothing, which also counts as blank.
            If String.IsNullOrEmpty(RowText) Then
                ' The row leaves the grid here, before any statistic is computed, so none of the
                ' grid queries below ever see a blank row and the date range ignores it too.
                dgv_SalesData.Rows.RemoveAt(row.Index)
                BlankCount += 1
            Else
                ' Only non-blank rows go into dt, so the dt.Compute fallbacks below see the same
                ' rows that the grid keeps after removal.
                dt.Rows.Add(dRow)
            End If
        Next

        Try
            ' Counted after blank rows were removed, so blank rows are not included.
            TransCount = dgv_SalesData.Rows.Count
        Catch ex As Exception
        End Try
        ' Convert.ToDateTime returns a Date cell unchanged but parses a string cell under the
        ' current culture, so text such as 03/04/2021 can mean different days on machines with
        ' different regional settings.
        Try
            ' An empty grid makes Max throw, and a TrDate cell that cannot convert throws too.
            ' Either way the Catch leaves the date at Date's default of 1 January 0001. Empty
            ' cells are skipped, as "" throws and Nothing would convert to that same minimum date.
            TrEndDate = (From r As DataGridViewRow In dgv_SalesData.Rows
                         Where Convert.ToString(r.Cells("TrDate").Value) <> ""
                         Select Convert.ToDateTime(r.Cells("TrDate").Value)).Max
        Catch ex As Exception
        End Try
        ' Min and Max run over the same filtered sequence. With one dated row, both dates equal
        ' that row's date. With dates on the 5th, 12th and 9th of one month, the begin date is the
        ' 5th and the end date is the 12th.
        Try
            ' The begin date is computed separately from the end date, but the same conversion
            ' failures affect both.
            TrStartDate = (From r As DataGridViewRow In dgv_SalesData.Rows
                           Where Convert.ToString(r.Cells("TrDate").Value) <> ""
                           Select Convert.ToDateTime(r.Cells("TrDate").Value)).Min
        Catch ex As Exception
        End Try
        ' Set by one of two strategies chosen by rb_MultipleColumns. In either branch, a failure
        ' leaves the count at its default of 0, because none of the Catch blocks assign anything.
        Dim DrCountUsingLINQ As Integer
        Dim DrAmountUsingLINQ As Double = 0
        ' rb_MultipleColumns only changes how debits are counted and summed. Credits, taxes and
        ' all other columns always use the per-row grid query.
        If rb_MultipleColumns.Checked = False Then
            Try
                Try
                    DrCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                   Where Convert.ToDouble(r.Cells("DebitAmt").Value) <> 0.0
                                   Select Convert.ToDouble(r.Cells("DebitAmt").Value)).Count
                Catch ex As Exception
                    ' The fallback filters on the string column, so it counts every non-empty
                    ' text, including "0". If it throws as well, the outer Catch leaves the value
                    ' at 0. The same two-level pattern repeats for each column below.
                    DrCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' "))
                End Try
            Catch ex As Exception
            End Try
            ' The sum repeats the count's filter, so a cell that sent the count to its fallback
            ' sends the sum to its own fallback as well.
            Try
                Try
                    DrAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                    Where Convert.ToDouble(r.Cells("DebitAmt").Value) <> 0.0
                                    Select Convert.ToDouble(r.Cells("DebitAmt").Value)).Sum
                Catch ex As Exception
                    ' The fallback keeps only values that IsNumeric accepts, so text such as "abc"
                    ' or "" is skipped instead of throwing, and "12.50" adds 12.5. With 100, ""
                    ' and 50 the sum is 150. A "0" passes IsNumeric here but adds nothing.
                    DrAmountUsingLINQ = (From row In dt.AsEnumerable() Where IsNumeric(row("DebitAmt")) Select Convert.ToDouble(row("DebitAmt"))).Sum
                End Try
            Catch ex As Exception
            End Try
        Else
            Try
                ' In multiple-column mode the debit figures come from the distinct DebitAmt
                ' strings in dt, so a repeated amount is counted and summed once. For example,
                ' 100, 100 and 250 give a count of 2 and a sum of 350. Field(Of String) works
                ' because dt's columns are strings.
                Dim values = (From row In dt
                    Select row.Field(Of String)("DebitAmt")).Distinct
                ' values is a deferred query, so Count and each ElementAtOrDefault call below run
                ' the Distinct over dt again. Field(Of String) turns a DBNull field into Nothing,
                ' which forms one distinct entry of its own: it is counted here and converted to 0
                ' below. For 100, 100 and a DBNull field, the count is 2 and the sum is 100.
                Dim DrCount12r As Integer = values.Count
                DrCountUsingLINQ = DrCount12r
                Dim DList12r = New List(Of Double)()
                For i = 0 To values.Count - 1
                    DList12r.Add(Convert.ToDouble(values.ElementAtOrDefault(i)))
                Next

                Dim DAmount12r As Double = DList12r.Sum
                DrAmountUsingLINQ = DAmount12r

            Catch ex As Exception
            End Try

        End If
        ' The credit figures feed three places: the credit count row, the combined total, and the
        ' optional sales or purchase-return rows.
        Dim CrCountUsingLINQ As Integer
        Dim CrAmountUsingLINQ As Double = 0


        Try
            Try

                ' Credits use the per-row query and fallback rules shown for debits, whatever
                ' rb_MultipleColumns is set to.
                CrCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                               Where Convert.ToDouble(r.Cells("CreditAmount").Value) <> 0.0
                               Select Convert.ToDouble(r.Cells("CreditAmount").Value)).Count
            Catch ex As Exception
                CrCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try

                CrAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                Where Convert.ToDouble(r.Cells("CreditAmount").Value) <> 0.0
                                Select Convert.ToDouble(r.Cells("CreditAmount").Value)).Sum
            Catch ex As Exception
                CrAmountUsingLINQ = (From row In dt.AsEnumerable() Where IsNumeric(row("CreditAmount")) Select Convert.ToDouble(row("CreditAmount"))).Sum
            End Try
        Catch ex As Exception
        End Try
        ' IGST, SGST, CGST, cess, discount and the LedgerAmt columns follow the same rule:
        ' non-zero grid values, or non-empty strings in the fallback.
        Dim IGSTCountUsingLINQ As Integer
        ' The IGST count and sum fill the fixed rows 9 and 10, and the IGST sum is also added into
        ' the combined total.
        Dim IGSTAmountUsingLINQ As Double = 0


        Try
            Try
                IGSTCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                 Where Convert.ToDouble(r.Cells("IGST").Value) <> 0.0
                                 Select Convert.ToDouble(r.Cells("IGST").Value)).Count
            Catch ex As Exception
                IGSTCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([IGST])", "[IGST] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                IGSTAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                  Where Convert.ToDouble(r.Cells("IGST").Value) <> 0.0
                                  Select Convert.ToDouble(r.Cells("IGST").Value)).Sum
            Catch ex As Exception
                IGSTAmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([IGST])", "[IGST] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim SGSTCountUsingLINQ As Integer
        ' The SGST count and sum fill the fixed rows 11 and 12, and the SGST sum is also added
        ' into the combined total.
        Dim SGSTAmountUsingLINQ As Double = 0


        Try
            Try
                SGSTCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                 Where Convert.ToDouble(r.Cells("SGST").Value) <> 0.0
                                 Select Convert.ToDouble(r.Cells("SGST").Value)).Count
            Catch ex As Exception
                SGSTCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([SGST])", "[SGST] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                SGSTAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                  Where Convert.ToDouble(r.Cells("SGST").Value) <> 0.0
                                  Select Convert.ToDouble(r.Cells("SGST").Value)).Sum
            Catch ex As Exception
                SGSTAmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([SGST])", "[SGST] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim CGSTCountUsingLINQ As Integer
        ' The CGST count and sum fill the fixed rows 13 and 14, and the CGST sum is also added
        ' into the combined total.
        Dim CGSTAmountUsingLINQ As Double = 0


        Try
            Try
                CGSTCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                 Where Convert.ToDouble(r.Cells("CGST").Value) <> 0.0
                                 Select Convert.ToDouble(r.Cells("CGST").Value)).Count
            Catch ex As Exception
                CGSTCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([CGST])", "[CGST] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                CGSTAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                  Where Convert.ToDouble(r.Cells("CGST").Value) <> 0.0
                                  Select Convert.ToDouble(r.Cells("CGST").Value)).Sum
            Catch ex As Exception
                CGSTAmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([CGST])", "[CGST] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim CessCountUsingLINQ As Integer
        ' The cess count and sum fill the fixed rows 15 and 16, the last rows addressed by a
        ' literal index, and the cess sum is also added into the combined total.
        Dim CessAmountUsingLINQ As Double = 0


        Try
            Try
                CessCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                 Where Convert.ToDouble(r.Cells("Cess").Value) <> 0.0
                                 Select Convert.ToDouble(r.Cells("Cess").Value)).Count
            Catch ex As Exception
                CessCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([Cess])", "[Cess] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                CessAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                  Where Convert.ToDouble(r.Cells("Cess").Value) <> 0.0
                                  Select Convert.ToDouble(r.Cells("Cess").Value)).Sum
            Catch ex As Exception
                CessAmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([Cess])", "[Cess] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim DiscountCountUsingLINQ As Integer
        ' Like the debit-side ledgers, the discount sum is subtracted in the combined total. Its
        ' count and sum fill the first two counter-indexed rows, 17 and 18.
        Dim DiscountAmountUsingLINQ As Double = 0


        Try
            Try
                DiscountCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                     Where Convert.ToDouble(r.Cells("Discount").Value) <> 0.0
                                     Select Convert.ToDouble(r.Cells("Discount").Value)).Count
            Catch ex As Exception
                DiscountCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([Discount])", "[Discount] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                DiscountAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                      Where Convert.ToDouble(r.Cells("Discount").Value) <> 0.0
                                      Select Convert.ToDouble(r.Cells("Discount").Value)).Sum
            Catch ex As Exception
                DiscountAmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([Discount])", "[Discount] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim RoundOffCountUsingLINQ As Integer
        ' Round-off values can be negative, and the filter drops only exact zeros. A row with -0.3
        ' and one with 0.4 therefore give a count of 2 and a sum of about 0.1, which is added into
        ' the combined total. These figures fill rows 19 and 20.
        Dim RoundOffAmountUsingLINQ As Double = 0


        ' Round-off and packing charges follow the same two-level pattern as the columns above.
        Try
            Try
                RoundOffCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                     Where Convert.ToDouble(r.Cells("RoundOff").Value) <> 0.0
                                     Select Convert.ToDouble(r.Cells("RoundOff").Value)).Count
            Catch ex As Exception
                RoundOffCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([RoundOff])", "[RoundOff] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                RoundOffAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                      Where Convert.ToDouble(r.Cells("RoundOff").Value) <> 0.0
                                      Select Convert.ToDouble(r.Cells("RoundOff").Value)).Sum
            Catch ex As Exception
                RoundOffAmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([RoundOff])", "[RoundOff] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Dim OtherchargesCountUsingLINQ As Integer
        ' Declared without an initial value, like the ledger amounts below, but a Double still
        ' starts at 0, so a failure in both queries leaves 0 as for the other columns. The figures
        ' come from the PackingCharges column and fill rows 21 and 22 under the
        ' Packing/OtherCharges labels.
        Dim OtherchargesAmountUsingLINQ As Double


        Try
            Try
                OtherchargesCountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                              Where Convert.ToDouble(r.Cells("PackingCharges").Value) <> 0.0
                                              Select Convert.ToDouble(r.Cells("PackingCharges").Value)).Count
            Catch ex As Exception
                OtherchargesCountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([PackingCharges])", "[PackingCharges] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                OtherchargesAmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                               Where Convert.ToDouble(r.Cells("PackingCharges").Value) <> 0.0
                                               Select Convert.ToDouble(r.Cells("PackingCharges").Value)).Sum
            Catch ex As Exception
                OtherchargesAmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([PackingCharges])", "[PackingCharges] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        ' Ledgers 1 to 6 each read their own LedgerAmt column. The number in the column name ties
        ' these figures to the ledgerName and ledgerAmountType with the same number in
        ' GlobalVariable1.
        Dim Ledger_1_CountUsingLINQ As Integer
        Dim Ledger_1_AmountUsingLINQ As Double

        Try
            Try
                Ledger_1_CountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                           Where Convert.ToDouble(r.Cells("LedgerAmt1").Value) <> 0.0
                                           Select Convert.ToDouble(r.Cells("LedgerAmt1").Value)).Count
            Catch ex As Exception
                Ledger_1_CountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([LedgerAmt1])", "[LedgerAmt1] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                Ledger_1_AmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                            Where Convert.ToDouble(r.Cells("LedgerAmt1").Value) <> 0.0
                                            Select Convert.ToDouble(r.Cells("LedgerAmt1").Value)).Sum
            Catch ex As Exception
                Ledger_1_AmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([LedgerAmt1])", "[LedgerAmt1] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim Ledger_2_CountUsingLINQ As Integer
        Dim Ledger_2_AmountUsingLINQ As Double

        Try
            Try
                Ledger_2_CountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                           Where Convert.ToDouble(r.Cells("LedgerAmt2").Value) <> 0.0
                                           Select Convert.ToDouble(r.Cells("LedgerAmt2").Value)).Count
            Catch ex As Exception
                Ledger_2_CountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([LedgerAmt2])", "[LedgerAmt2] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                Ledger_2_AmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                            Where Convert.ToDouble(r.Cells("LedgerAmt2").Value) <> 0.0
                                            Select Convert.ToDouble(r.Cells("LedgerAmt2").Value)).Sum
            Catch ex As Exception
                Ledger_2_AmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([LedgerAmt2])", "[LedgerAmt2] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim Ledger_3_CountUsingLINQ As Integer
        Dim Ledger_3_AmountUsingLINQ As Double

        Try
            Try
                Ledger_3_CountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                           Where Convert.ToDouble(r.Cells("LedgerAmt3").Value) <> 0.0
                                           Select Convert.ToDouble(r.Cells("LedgerAmt3").Value)).Count
            Catch ex As Exception
                Ledger_3_CountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([LedgerAmt3])", "[LedgerAmt3] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                Ledger_3_AmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                            Where Convert.ToDouble(r.Cells("LedgerAmt3").Value) <> 0.0
                                            Select Convert.ToDouble(r.Cells("LedgerAmt3").Value)).Sum
            Catch ex As Exception
                Ledger_3_AmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([LedgerAmt3])", "[LedgerAmt3] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim Ledger_4_CountUsingLINQ As Integer
        Dim Ledger_4_AmountUsingLINQ As Double

        Try
            Try
                Ledger_4_CountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                           Where Convert.ToDouble(r.Cells("LedgerAmt4").Value) <> 0.0
                                           Select Convert.ToDouble(r.Cells("LedgerAmt4").Value)).Count
            Catch ex As Exception
                Ledger_4_CountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([LedgerAmt4])", "[LedgerAmt4] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                Ledger_4_AmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                            Where Convert.ToDouble(r.Cells("LedgerAmt4").Value) <> 0.0
                                            Select Convert.ToDouble(r.Cells("LedgerAmt4").Value)).Sum
            Catch ex As Exception
                Ledger_4_AmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([LedgerAmt4])", "[LedgerAmt4] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim Ledger_5_CountUsingLINQ As Integer
        Dim Ledger_5_AmountUsingLINQ As Double

        Try
            Try
                Ledger_5_CountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                           Where Convert.ToDouble(r.Cells("LedgerAmt5").Value) <> 0.0
                                           Select Convert.ToDouble(r.Cells("LedgerAmt5").Value)).Count
            Catch ex As Exception
                Ledger_5_CountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([LedgerAmt5])", "[LedgerAmt5] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                Ledger_5_AmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                            Where Convert.ToDouble(r.Cells("LedgerAmt5").Value) <> 0.0
                                            Select Convert.ToDouble(r.Cells("LedgerAmt5").Value)).Sum
            Catch ex As Exception
                Ledger_5_AmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([LedgerAmt5])", "[LedgerAmt5] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        Dim Ledger_6_CountUsingLINQ As Integer
        Dim Ledger_6_AmountUsingLINQ As Double

        Try
            Try
                Ledger_6_CountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                           Where Convert.ToDouble(r.Cells("LedgerAmt6").Value) <> 0.0
                                           Select Convert.ToDouble(r.Cells("LedgerAmt6").Value)).Count
            Catch ex As Exception
                Ledger_6_CountUsingLINQ = Convert.ToInt32(dt.Compute("COUNT([LedgerAmt6])", "[LedgerAmt6] <> '' "))
            End Try
        Catch ex As Exception
        End Try
        Try
            Try
                Ledger_6_AmountUsingLINQ = (From r As DataGridViewRow In dgv_SalesData.Rows
                                            Where Convert.ToDouble(r.Cells("LedgerAmt6").Value) <> 0.0
                                            Select Convert.ToDouble(r.Cells("LedgerAmt6").Value)).Sum
            Catch ex As Exception
                Ledger_6_AmountUsingLINQ = Convert.ToInt32(dt.Compute("SUM([LedgerAmt6])", "[LedgerAmt6] <> '' "))
            End Try
        Catch ex As Exception
        End Try

        ' Ledgers 7 to 10, the dialog's four free ledgers, are counted and summed as ledgers 1 to 6.
        Dim ledgerAmounts = Function(col As String) (From r As DataGridViewRow In dgv_SalesData.Rows
                                                     Where Convert.ToDouble(r.Cells(col).Value) <> 0.0
                                                     Select Convert.ToDouble(r.Cells(col).Value)).ToList()
        Dim ledger7Amounts = ledgerAmounts("LedgerAmt7")
        Dim Ledger_7_CountUsingLINQ As Integer = ledger7Amounts.Count
        Dim Ledger_7_AmountUsingLINQ As Double = ledger7Amounts.Sum

        Dim ledger8Amounts = ledgerAmounts("LedgerAmt8")
        Dim Ledger_8_CountUsingLINQ As Integer = ledger8Amounts.Count
        Dim Ledger_8_AmountUsingLINQ As Double = ledger8Amounts.Sum

        Dim ledger9Amounts = ledgerAmounts("LedgerAmt9")
        Dim Ledger_9_CountUsingLINQ As Integer = ledger9Amounts.Count
        Dim Ledger_9_AmountUsingLINQ As Double = ledger9Amounts.Sum

        Dim ledger10Amounts = ledgerAmounts("LedgerAmt10")
        Dim Ledger_10_CountUsingLINQ As Integer = ledger10Amounts.Count
        Dim Ledger_10_AmountUsingLINQ As Double = ledger10Amounts.Sum

        ' Ledger_cr_Amount is added and Ledger_dr_Amount subtracted in the combined total, so a
        ' ledger's type setting decides the sign of its sum there. For example, a ledger summing
        ' 50 moves the total by +50 as "cr" or by −50 as "dr".
        Dim Ledger_dr_Amount As Double = 0
        Dim Ledger_cr_Amount As Double = 0

        ' Each ledger total joins the debit side or the credit side according to its
        ' ledgerAmountType. A type other than "dr" or "cr", including Nothing, leaves that ledger
        ' out of both.
        If GlobalVariable1.ledgerAmountType1 = "dr" Then
            Ledger_dr_Amount += Ledger_1_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType1 = "cr" Then
            Ledger_cr_Amount += Ledger_1_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType2 = "dr" Then
            Ledger_dr_Amount += Ledger_2_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType2 = "cr" Then
            Ledger_cr_Amount += Ledger_2_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType3 = "dr" Then
            Ledger_dr_Amount += Ledger_3_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType3 = "cr" Then
            Ledger_cr_Amount += Ledger_3_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType4 = "dr" Then
            Ledger_dr_Amount += Ledger_4_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType4 = "cr" Then
            Ledger_cr_Amount += Ledger_4_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType5 = "dr" Then
            Ledger_dr_Amount += Ledger_5_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType5 = "cr" Then
            Ledger_cr_Amount += Ledger_5_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType6 = "dr" Then
            Ledger_dr_Amount += Ledger_6_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType6 = "cr" Then
            Ledger_cr_Amount += Ledger_6_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType7 = "dr" Then
            Ledger_dr_Amount += Ledger_7_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType7 = "cr" Then
            Ledger_cr_Amount += Ledger_7_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType8 = "dr" Then
            Ledger_dr_Amount += Ledger_8_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType8 = "cr" Then
            Ledger_cr_Amount += Ledger_8_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType9 = "dr" Then
            Ledger_dr_Amount += Ledger_9_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType9 = "cr" Then
            Ledger_cr_Amount += Ledger_9_AmountUsingLINQ
        End If
        If GlobalVariable1.ledgerAmountType10 = "dr" Then
            Ledger_dr_Amount += Ledger_10_AmountUsingLINQ
        ElseIf GlobalVariable1.ledgerAmountType10 = "cr" Then
            Ledger_cr_Amount += Ledger_10_AmountUsingLINQ
        End If

        Dim SumOfDebitAmount As Double
        Try
            ' Worked example: credits 1000 + IGST 180 + CGST 0 + SGST 0 + cess 0 + cr ledgers 50 −
            ' discount 30 − dr ledgers 20 + round-off 0.4 + packing 10 = 1190.4.
            SumOfDebitAmount = CrAmountUsingLINQ + IGSTAmountUsingLINQ + CGSTAmountUsingLINQ + SGSTAmountUsingLINQ + CessAmountUsingLINQ + Ledger_cr_Amount - DiscountAmountUsingLINQ - Ledger_dr_Amount + RoundOffAmountUsingLINQ + OtherchargesAmountUsingLINQ
        Catch ex As Exception
        End Try
        Try
            ' Rows 0 to 16 use fixed indices, so each Rows.Add must stay paired with the index it
            ' fills. Inserting a row here means renumbering every fixed index after it.
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(0).Cells("Col1").Value = "No. Of Transactions"
            ' Col1 always holds the label and Col2 the value. Counts go into Col2 as Integers,
            ' while amounts go in as text already formatted with N2.
            dgv_Statistics.Rows(0).Cells("Col2").Value = TransCount

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(1).Cells("Col1").Value = "Trans. Begin Date"
            ' SystemDateFormat is used as a custom format string. The 1 January 0001 fallback date
            ' is printed through it as well.
            dgv_Statistics.Rows(1).Cells("Col2").Value = TrStartDate.ToString(GlobalVariable1.SystemDateFormat)
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(2).Cells("Col1").Value = "Trans. End Date"
            dgv_Statistics.Rows(2).Cells("Col2").Value = TrEndDate.ToString(GlobalVariable1.SystemDateFormat)
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(3).Cells("Col1").Value = "No. of Debits"
            ' This row shows the debit count from whichever strategy rb_MultipleColumns selected:
            ' distinct DebitAmt strings when checked, non-zero DebitAmt cells otherwise.
            dgv_Statistics.Rows(3).Cells("Col2").Value = DrCountUsingLINQ
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(4).Cells("Col1").Value = "Sum of Debits"
            ' N2 shows two decimals with the current culture's group separator, for example 1234.5
            ' as 1,234.50 under en-US.
            dgv_Statistics.Rows(4).Cells("Col2").Value = SumOfDebitAmount.ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(5).Cells("Col1").Value = "No. of Credits"
            dgv_Statistics.Rows(5).Cells("Col2").Value = CrCountUsingLINQ
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(6).Cells("Col1").Value = "Sum of Credits"
            dgv_Statistics.Rows(6).Cells("Col2").Value = SumOfDebitAmount.ToString("N2")
            ' Rows 7 and 8 exist only when CheckReturnvalue is "sales" or "purchasereturn". The
            ' fixed indices from 9 onward assume one of these matched; otherwise the Rows(9)
            ' lookup throws and the Catch stops filling the panel there.
            If GlobalVariable1.CheckReturnvalue = "sales" Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(7).Cells("Col1").Value = "No. of Sales"
                ' The sales and purchase-return rows reuse the credit count and the plain credit
                ' sum rather than the combined total. With credits of 1000 and IGST of 180, row 8
                ' shows 1,000.00 while row 6 shows 1,180.00 under en-US formatting.
                dgv_Statistics.Rows(7).Cells("Col2").Value = CrCountUsingLINQ
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(8).Cells("Col1").Value = "Sum of Sales"
                dgv_Statistics.Rows(8).Cells("Col2").Value = CrAmountUsingLINQ.ToString("N2")
            ElseIf GlobalVariable1.CheckReturnvalue = "purchasereturn" Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(7).Cells("Col1").Value = "No. of Purchase Return"
                dgv_Statistics.Rows(7).Cells("Col2").Value = CrCountUsingLINQ
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(8).Cells("Col1").Value = "Sum of Purchase Return"
                dgv_Statistics.Rows(8).Cells("Col2").Value = CrAmountUsingLINQ.ToString("N2")
            End If

            ' Rows.Add with no arguments appends one empty row and returns its index. The code
            ' ignores that return value and relies on the literal index matching it.
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(9).Cells("Col1").Value = "No. of IGST"
            dgv_Statistics.Rows(9).Cells("Col2").Value = IGSTCountUsingLINQ
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(10).Cells("Col1").Value = "Sum of IGST"
            dgv_Statistics.Rows(10).Cells("Col2").Value = IGSTAmountUsingLINQ.ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(11).Cells("Col1").Value = "No. of SGST"
            dgv_Statistics.Rows(11).Cells("Col2").Value = SGSTCountUsingLINQ
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(12).Cells("Col1").Value = "Sum of SGST"
            dgv_Statistics.Rows(12).Cells("Col2").Value = SGSTAmountUsingLINQ.ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(13).Cells("Col1").Value = "No. of CGST"
            dgv_Statistics.Rows(13).Cells("Col2").Value = CGSTCountUsingLINQ
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(14).Cells("Col1").Value = "Sum of CGST"
            dgv_Statistics.Rows(14).Cells("Col2").Value = CGSTAmountUsingLINQ.ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(15).Cells("Col1").Value = "No. of Cess"
            dgv_Statistics.Rows(15).Cells("Col2").Value = CessCountUsingLINQ
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(16).Cells("Col1").Value = "Sum of Cess"
            dgv_Statistics.Rows(16).Cells("Col2").Value = CessAmountUsingLINQ.ToString("N2")
            ' From here the rows are optional, so a running counter replaces fixed indices. The
            ' counter always holds the index the next Rows.Add will create.
            Dim RowIndexCounter As Integer = 17

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of Discount"
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = DiscountCountUsingLINQ

            RowIndexCounter += 1
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of Discount"
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = DiscountAmountUsingLINQ.ToString("N2")

            RowIndexCounter += 1
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of RoundOff"
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = RoundOffCountUsingLINQ

            RowIndexCounter += 1
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of RoundOff"
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = RoundOffAmountUsingLINQ.ToString("N2")

            RowIndexCounter += 1
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of Packing/OtherCharges"
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = OtherchargesCountUsingLINQ

            RowIndexCounter += 1
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of Packing/OtherCharges"
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = OtherchargesAmountUsingLINQ.ToString("N2")

            ' The counter now points at the next free row. Each ledger pair below is added only
            ' when its ledgerName is non-empty, because VB's String = Nothing also matches "".
            ' Each pair advances the counter by two.
            RowIndexCounter += 1

            '------------Start Add Ledgers Master Wise Count & Amount in add in statistics Added on 22-03-2021------------------------
            If Not (GlobalVariable1.ledgerName1 = Nothing) Then
                ' After the packing rows the counter is 23. If only ledgerName1 and ledgerName3
                ' are set, ledger 1 fills rows 23 and 24, ledger 3 fills rows 25 and 26, and the
                ' blank-row count lands at 27.
                dgv_Statistics.Rows.Add()
                ' Ledger n's name labels the count and sum taken from the LedgerAmtn column.
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName1
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_1_CountUsingLINQ
                RowIndexCounter += 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName1
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_1_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            ' Each ledger block stands alone. An empty name for ledger 2 skips only its pair of
            ' rows, while its sum can still enter the combined total through ledgerAmountType2,
            ' which is checked independently of the name.
            If Not (GlobalVariable1.ledgerName2 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName2
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_2_CountUsingLINQ
                RowIndexCounter += 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName2
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_2_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            If Not (GlobalVariable1.ledgerName3 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName3
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_3_CountUsingLINQ
                RowIndexCounter += 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName3
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_3_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            If Not (GlobalVariable1.ledgerName4 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName4
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_4_CountUsingLINQ
                RowIndexCounter += 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName4
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_4_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            If Not (GlobalVariable1.ledgerName5 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName5
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_5_CountUsingLINQ
                RowIndexCounter += 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName5
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_5_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            If Not (GlobalVariable1.ledgerName6 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName6
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_6_CountUsingLINQ
                RowIndexCounter += 1


                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName6
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_6_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            ' Ledgers 7 to 10 are displayed like the others. Since their figures were computed
            ' outside any Try, reaching this point means those queries succeeded.
            If Not (GlobalVariable1.ledgerName7 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName7
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_7_CountUsingLINQ
                RowIndexCounter += 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName7
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_7_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            If Not (GlobalVariable1.ledgerName8 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName8
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_8_CountUsingLINQ
                RowIndexCounter += 1


                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName8
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_8_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            If Not (GlobalVariable1.ledgerName9 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName9
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_9_CountUsingLINQ
                RowIndexCounter += 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName9
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_9_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            If Not (GlobalVariable1.ledgerName10 = Nothing) Then
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. of " & GlobalVariable1.ledgerName10
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_10_CountUsingLINQ
                RowIndexCounter += 1

                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "Sum of " & GlobalVariable1.ledgerName10
                dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = Ledger_10_AmountUsingLINQ.ToString("N2")
                RowIndexCounter += 1
            End If
            '------------End Add Ledgers Master Wise Count & Amount in add in statistics Added on 22-03-2021------------------------

            dgv_Statistics.Rows.Add()
            ' The blank-row count always comes last, after however many ledger pairs were added.
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col1").Value = "No. Of Blank Rows"
            ' BlankCount covers only rows removed during this call. Rows removed by an earlier
            ' call are already gone from the grid and are not counted again.
            dgv_Statistics.Rows(RowIndexCounter).Cells("Col2").Value = BlankCount

            ' Alignment and auto-size are set after all rows exist, so sizing measures the final
            ' contents.
            dgv_Statistics.Columns("Col2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' AllCells sizes each column to fit all of its cells, header included, and each row to
            ' fit its cells, so the panel adapts to long ledger names and large formatted amounts.
            dgv_Statistics.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgv_Statistics.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Catch ex As Exception
        End Try

    End Sub
End Class
