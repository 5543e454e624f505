' Summarises and reshapes the transaction rows held in dgv_SalesData, and draws a percentage over
' ProgressBar1 while Timer1 advances it. GetStatistics copies the grid into a DataTable, deletes
' fully blank grid rows and writes eight figures into dgv_Statistics. PreviewData turns the same
' grid into the form-level dtPreview table, with renamed columns and sign-adjusted amounts. The
' grid is therefore shared state: rows removed by GetStatistics or by the delete button are absent
' from the next preview. Many calculations swallow their own exceptions so that the others can
' still complete.
Imports T_CAAT.Excel
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports T_CAAT.DBase_SQL
Imports Mixpanel
Imports Newtonsoft.Json
Imports System.Net.Http
Imports WINCER_PF



Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Draws the percentage straight onto the bar's surface through CreateGraphics, so the text is
    ''' not kept and is lost on the next repaint; Timer1_Tick redraws it after each Refresh. CInt
    ''' rounds half to even: a Value of 25 with a Maximum of 200 gives 12.5, which is shown as
    ''' "12%".
    ''' </summary>
    Private Sub UpdatePBar()
        ' Updates percentage shown on ProgressBar.

        ' Create some variables so we can center text in progress bar.
        Dim fLeft As Single ' Left side of text.
        Dim fTop As Single  ' Top of text.

        ' Create string to hold percent complete.
        Dim strPercent As String = CInt((ProgressBar1.Value / ProgressBar1.Maximum) * 100).ToString & "%"

        ' Assign Graphics object and call MeasureString to determine 
        '  area needed to display text using the specified font.
        Dim objGraphics As Graphics = ProgressBar1.CreateGraphics()
        Dim objSize As SizeF = objGraphics.MeasureString(strPercent, ProgressBar1.Font, ProgressBar1.Width)

        ' Center text in progress bar.
        fLeft = CSng(ProgressBar1.Width / 2 - objSize.Width / 2)
        ' Centering example: a bar 200 px wide with text 40 px wide gives fLeft = 100 - 20 = 80.
        fTop = CSng(ProgressBar1.Height / 2 - objSize.Height / 2)

        ' Insert text in progress bar.
        objGraphics.DrawString(strPercent, ProgressBar1.Font, Brushes.Black, fLeft, fTop)
        ' Releases the Graphics object, which is created anew for every single draw.
        objGraphics.Dispose()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ProgressBar1.Increment(1) ' Increment ProgressBar by preset step value of one.
        ' Refresh repaints the bar before the text is drawn; drawing first would let the repaint
        ' erase the percentage.
        ProgressBar1.Refresh()
        UpdatePBar()
        ' Increment never pushes Value past Maximum, so this equality is reached and the timer
        ' stops.
        If ProgressBar1.Value = ProgressBar1.Maximum Then ' If ProgressBar is full, stop timer.
            Timer1.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds the summary in dgv_Statistics from dgv_SalesData. It first copies the grid into a
    ''' string-typed DataTable, which serves as fallback data when reading grid cells directly
    ''' throws. As a side effect it deletes fully blank rows from dgv_SalesData. Each figure is
    ''' computed inside its own Try with an empty Catch, so a failing figure keeps its initial value
    ''' (0 or the default Date) and the others still appear.
    ''' </summary>
    Protected Sub GetStatistics()
        dgv_Statistics.Rows.Clear()

        Dim dtSales As Integer
        Dim dtmStartDate, dtmEndDate As Date
        ' Assigning Nothing to an Integer or Double gives 0, so these start at zero like the sums
        ' that are set explicitly.
        Dim intTransDebits As Integer = Nothing
        Dim intTransCredits As Integer = Nothing
        Dim intBlankDR As Integer
        Dim dblSumDebits As Double = 0
        Dim dblNoSales As Double = Nothing
        Dim dblNoPurchases As Double = Nothing
        Dim dblSumSales As Double = 0
        Dim dblSumPurchases As Double = 0
        Dim dblSumCredits As Double = 0

        ' Columns are added by name only, so all of them are String-typed; this is why the
        ' fallbacks below compare with '' and test IsNumeric.
        Dim dtSalesStk As New DataTable
        For Each col As DataGridViewColumn In dgv_SalesData.Columns
            dtSalesStk.Columns.Add(col.Name)
            dtSalesStk.Columns(col.Name).Caption = col.HeaderText
        Next

        ' ToList takes a snapshot, so rows can be removed from the grid inside this loop without
        ' breaking the enumeration. rowSel.Index is read at removal time, so it still points at
        ' the right row after earlier removals.
        For Each rowSel As DataGridViewRow In dgv_SalesData.Rows.Cast(Of DataGridViewRow).ToList()
            Dim NewRow As DataRow = dtSalesStk.NewRow
            For Each col As DataColumn In dtSalesStk.Columns
                ' SlNo is left unset in the copy, so a serial number alone never makes a row count
                ' as non-blank.
                If col.ColumnName = "SlNo" Then
                Else
                    NewRow(col.ColumnName) = rowSel.Cells(col.ColumnName).Value
                End If
            Next

            'check if the row is blank
            Dim list As List(Of Object) = New List(Of Object)(NewRow.ItemArray)
            Dim rowValue As String = Nothing
            For Each l As Object In list
                ' DBNull values turn into empty strings here, so a row whose copied cells are all
                ' empty yields an empty rowValue.
                rowValue = rowValue + l.ToString
            Next
            If String.IsNullOrEmpty(rowValue) Then
                ' A blank row is deleted from the grid itself and is not added to dtSalesStk, so
                ' the figures below leave it out.
                dgv_SalesData.Rows.RemoveAt(rowSel.Index)
            Else
                dtSalesStk.Rows.Add(NewRow)
            End If

        Next


        Try
            ' The figure shown is the SlNo of the last grid row, not a count of rows; if that cell
            ' can't be read as an Integer, dtSales stays 0.
            dtSales = dgv_SalesData.Rows(dgv_SalesData.Rows.Count - 1).Cells("SlNo").Value
        Catch ex As Exception
        End Try

        'GET MAX DATE
        Try
            ' dtmStartDate takes the latest TrDate (Max) and is shown below as the end date, while
            ' dtmEndDate takes the earliest (Min). A DBNull or unparseable date throws and leaves
            ' that variable at Date's default value.
            dtmStartDate = dgv_SalesData.Rows.Cast(Of DataGridViewRow).Max(Function(r) Convert.ToDateTime(r.Cells("TrDate").Value))
        Catch ex As Exception

        End Try

        ' Get min date here
        Try
            dtmEndDate = dgv_SalesData.Rows.Cast(Of DataGridViewRow).Min(Function(r) Convert.ToDateTime(r.Cells("TrDate").Value))
        Catch ex As Exception

        End Try
        'Get No of debits
        Try
            Try
                ' Counts rows whose DebitAmt converts to a non-zero number; Nothing converts to 0
                ' and is not counted. A DBNull or non-numeric cell throws and switches to the
                ' table fallback, which instead counts every non-empty DebitAmt text, including
                ' "0".
                intTransDebits = dgv_SalesData.Rows.Cast(Of DataGridViewRow).Count(Function(r) Convert.ToDouble(r.Cells("DebitAmt").Value) <> 0)
            Catch ex As Exception
                intTransDebits = Convert.ToInt32(dtSalesStk.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' "))
            End Try
        Catch ex As Exception

        End Try
        'Get the sum of Debits
        Try
            Try
                dblSumDebits = dgv_SalesData.Rows.Cast(Of DataGridViewRow).Sum(Function(r) Convert.ToDouble(r.Cells("DebitAmt").Value))
            Catch ex As Exception
                dblSumDebits = dtSalesStk.AsEnumerable().Where(Function(r) IsNumeric(r("DebitAmt"))).Sum(Function(r) Convert.ToDouble(r("DebitAmt")))
            End Try
        Catch ex As Exception

        End Try

        ' Get the number of credits
        Try
            Try
                ' Same two-stage count as for debits, applied to the CreditAmount column.
                intTransCredits = dgv_SalesData.Rows.Cast(Of DataGridViewRow).Count(Function(r) Convert.ToDouble(r.Cells("CreditAmount").Value) <> 0)
            Catch ex As Exception
                intTransCredits = Convert.ToInt32(dtSalesStk.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' "))
            End Try
        Catch ex As Exception

        End Try

        'Get Sum of Credits
        Try
            Try
                ' Same sum with the IsNumeric-filtered fallback, applied to CreditAmount.
                dblSumCredits = dgv_SalesData.Rows.Cast(Of DataGridViewRow).Sum(Function(r) Convert.ToDouble(r.Cells("CreditAmount").Value))
            Catch ex As Exception
                dblSumCredits = dtSalesStk.AsEnumerable().Where(Function(r) IsNumeric(r("CreditAmount"))).Sum(Function(r) Convert.ToDouble(r("CreditAmount")))
            End Try
        Catch ex As Exception

        End Try

        'Get no of blank DR rows
        Try
            Dim s As String = Nothing

            For intRow = 0 To dtSalesStk.Rows.Count - 1
                Dim list As List(Of Object) = New List(Of Object)(dtSalesStk.Rows(intRow).ItemArray)
                For Each l As Object In list

                    s = s + l.ToString
                Next
                If String.IsNullOrEmpty(s) Then
                    intBlankDR = intBlankDR + 1

                End If
            Next
        Catch ex As Exception

        End Try

        ' Rows are filled by the fixed indexes 0 to 7, which relies on the Rows.Clear at the top
        ' having emptied the grid.
        Try

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(0).Cells("Col1").Value = "No. Of Transactions"
            dgv_Statistics.Rows(0).Cells("Col2").Value = dtSales

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(1).Cells("Col1").Value = "Trans. Begin Date"
            ' The begin date shows the minimum date and the end date the maximum, both formatted
            ' with GlobalVariable1.SystemDateFormat.
            dgv_Statistics.Rows(1).Cells("Col2").Value = dtmEndDate.ToString(GlobalVariable1.SystemDateFormat)

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(2).Cells("Col1").Value = "Trans. End Date"
            dgv_Statistics.Rows(2).Cells("Col2").Value = dtmStartDate.ToString(GlobalVariable1.SystemDateFormat)

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(3).Cells("Col1").Value = "No. of Debits"
            dgv_Statistics.Rows(3).Cells("Col2").Value = intTransDebits

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(4).Cells("Col1").Value = "Sum of Debits"
            ' The sum is rounded to two places and formatted with N2 in the current culture, so
            ' 1234.5 shows as 1,234.50 under an English culture.
            dgv_Statistics.Rows(4).Cells("Col2").Value = Math.Round(dblSumDebits, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(5).Cells("Col1").Value = "No. of Credits"
            dgv_Statistics.Rows(5).Cells("Col2").Value = intTransCredits

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(6).Cells("Col1").Value = "Sum of Credits"
            dgv_Statistics.Rows(6).Cells("Col2").Value = Math.Round(dblSumCredits, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(7).Cells("Col1").Value = "No. Of Blank Rows"
            dgv_Statistics.Rows(7).Cells("Col2").Value = intBlankDR


            dgv_Statistics.Columns("Col2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Statistics.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgv_Statistics.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Removes whichever rows are selected in dgv_SalesData; GetStatistics and PreviewData read the
    ''' grid afresh, so the removal takes effect the next time either runs. Any exception ends the
    ''' loop silently and leaves the remaining selected rows in place.
    ''' </summary>
    Private Sub btn_DeleteUnwantedRows_Click(sender As Object, e As EventArgs) Handles btn_DeleteUnwantedRows.Click
        Try
            For Each rRow As DataGridViewRow In dgv_SalesData.SelectedRows
                dgv_SalesData.Rows.Remove(rRow)
            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the form-level dtPreview from every row of dgv_SalesData. Grid columns are copied
    ''' under the preview's own headings, and negative amounts are moved into the Credit column. All
    ''' columns are untyped, so numbers are stored as text. A DBNull or non-numeric amount cell
    ''' throws out of the row loop and ends in the error message box, leaving dtPreview with only
    ''' the rows copied so far.
    ''' </summary>
    Protected Sub PreviewData()
        Try
            processThread.Show("Loading data...Please wait")
            dtPreview = New DataTable
            dtPreview.Columns.Add("SlNo")
            dtPreview.Columns.Add("Date")
            dtPreview.Columns.Add("LedgerName")
            dtPreview.Columns.Add("VchType")
            dtPreview.Columns.Add("VchNumber")
            dtPreview.Columns.Add("Debit")
            dtPreview.Columns.Add("Credit")
            dtPreview.Columns.Add("Narration")

            ' From here on, ledger, party, tax, cost-centre and bill details are copied one-to-one
            ' from grid cells whose names differ from these headings.
            dtPreview.Columns.Add("LedgerWiseNarration")
            dtPreview.Columns.Add("Trans Type")
            dtPreview.Columns.Add("Party Name")
            dtPreview.Columns.Add("Buyer Name")
            dtPreview.Columns.Add("Value Date")
            dtPreview.Columns.Add("InvoiceNo")
            dtPreview.Columns.Add("Entered By")
            dtPreview.Columns.Add("Inst No")
            dtPreview.Columns.Add("Bill Due Date")
            dtPreview.Columns.Add("GSTIN")
            dtPreview.Columns.Add("GST Registration Type")
            dtPreview.Columns.Add("PAN")
            dtPreview.Columns.Add("VAT TIN No")
            dtPreview.Columns.Add("CST No")
            dtPreview.Columns.Add("Address")
            dtPreview.Columns.Add("Country")
            dtPreview.Columns.Add("State Name")
            dtPreview.Columns.Add("Place Of Supply")
            dtPreview.Columns.Add("Cost Category")
            dtPreview.Columns.Add("Cost Centre")
            dtPreview.Columns.Add("CC Debit")
            dtPreview.Columns.Add("CC Credit")
            dtPreview.Columns.Add("Bill Type")
            dtPreview.Columns.Add("Ref Name")
            dtPreview.Columns.Add("Credit Period")
            dtPreview.Columns.Add("BW Debit")
            dtPreview.Columns.Add("BW Credit")

            dtPreview.Columns.Add("Item Name")
            dtPreview.Columns.Add("Rate")
            dtPreview.Columns.Add("Ledger Item")
            dtPreview.Columns.Add("UOM")
            dtPreview.Columns.Add("Quantity")
            dtPreview.Columns.Add("Godown")

            Dim indx As Integer = 0
            indx = 1
            Dim dtmBDate As Date = Nothing
            Dim strBillDueDate As String = Nothing
            Dim dtmVDate As Date = Nothing
            Dim strVDate As String = Nothing
            Dim strVchType As String = Nothing
            Dim strDebitSign As String = Nothing
            Dim strCreditSign As String = Nothing
            ' Records whether the current row's debit was negative, which decides below whether
            ' CreditAmount may fill the Credit column.
            Dim strDRCR As String = Nothing


            For Each row As DataGridViewRow In dgv_SalesData.Rows
                Dim dtr As DataRow = dtPreview.NewRow()
                dtr("SlNo") = row.Cells("SlNo").Value
                dtr("Date") = row.Cells("TrDate").Value
                dtr("VchType") = row.Cells("VchType").Value
                ' This is overwritten on every row, so after the loop it holds only the last row's
                ' voucher type.
                strVchType = row.Cells("VchType").Value
                dtr("VchNumber") = row.Cells("VchNumber").Value
                dtr("LedgerName") = row.Cells("PartyName").Value

                ' The Double is implicitly turned into text so that a leading minus can be tested
                ' and trimmed. Example: DebitAmt -500 puts "500" in Credit and leaves Debit empty,
                ' while a cell holding Nothing converts to 0 and goes to Debit.
                strDebitSign = Convert.ToDouble(row.Cells("DebitAmt").Value)
                If strDebitSign.Contains("-") Then
                    strDebitSign = strDebitSign.TrimStart("-"c)
                    dtr("Credit") = strDebitSign
                    strDRCR = "NegValue"
                Else
                    dtr("Debit") = Convert.ToDouble(row.Cells("DebitAmt").Value)
                    strDRCR = "PositiveValue"
                End If

                ' Example: DebitAmt 200 with CreditAmount -75 gives Debit 200 and Credit "75", so
                ' a negative credit never moves to Debit. If both amounts are negative, the
                ' credit's magnitude overwrites the one moved over from the debit.
                strCreditSign = Convert.ToDouble(row.Cells("CreditAmount").Value)
                If strCreditSign.Contains("-") Then
                    strCreditSign = strCreditSign.TrimStart("-"c)
                    dtr("Credit") = strCreditSign
                Else
                    ' After a negative debit, Credit already holds that debit's magnitude, so a
                    ' non-negative CreditAmount is ignored rather than overwriting it.
                    If strDRCR = "NegValue" Then
                    Else
                        dtr("Credit") = Convert.ToDouble(row.Cells("CreditAmount").Value)
                    End If

                End If


                dtr("Narration") = row.Cells("Narration").Value

                dtr("LedgerWiseNarration") = row.Cells("LedgerWiseNarration").Value
                dtr("Trans Type") = row.Cells("TransType").Value
                dtr("Party Name") = row.Cells("PartyLedgerName").Value
                dtr("Buyer Name") = row.Cells("BuyerName").Value
                dtr("Value Date") = row.Cells("ValueDate").Value
                dtr("InvoiceNo") = row.Cells("InvoiceNo").Value
                dtr("Entered By") = row.Cells("EnteredBy").Value
                dtr("Inst No") = row.Cells("InstNo").Value
                dtr("Bill Due Date") = row.Cells("BillDueDate").Value
                dtr("GSTIN") = row.Cells("GSTIN").Value
                dtr("GST Registration Type") = row.Cells("GSTRegType").Value
                dtr("PAN") = row.Cells("PAN").Value
                dtr("VAT TIN No") = row.Cells("VATTinNo").Value
                dtr("CST No") = row.Cells("CSTNo").Value
                dtr("Address") = row.Cells("Address1").Value
                dtr("Country") = row.Cells("Country").Value
                dtr("State Name") = row.Cells("StateName").Value
                dtr("Place Of Supply") = row.Cells("PlaceOfSupply").Value
                dtr("Cost Category") = row.Cells("CostCategory").Value
                dtr("Cost Centre") = row.Cells("CostCentre").Value
                dtr("CC Debit") = row.Cells("CCDebit").Value
                dtr("CC Credit") = row.Cells("CCCredit").Value
                dtr("Bill Type") = row.Cells("BillType").Value
                dtr("Ref Name") = row.Cells("BillRefName").Value
                dtr("Credit Period") = row.Cells("BillCreditPeriod").Value
                dtr("BW Debit") = row.Cells("BWDebit").Value
                dtr("BW Credit") = row.Cells("BWCredit").Value

                dtr("Item Name") = row.Cells("ItemName").Value
                dtr("Rate") = row.Cells("Rate").Value
                dtr("Ledger Item") = row.Cells("ItemLedger").Value
                dtr("UOM") = row.Cells("UOM").Value
                dtr("Quantity") = row.Cells("Quantity").Value
                dtr("Godown") = row.Cells("Godown").Value

                Try
                    ' With the box ticked, CC Debit is replaced by the raw DebitAmt with its sign:
                    ' DebitAmt -500 gives CC Debit "-500" even though Debit is empty. A failed
                    ' conversion keeps the CCDebit value copied above.
                    If Chk_Dr_Amt_as_CC_DR.Checked = True Then
                        Try
                            dtr("CC Debit") = Convert.ToDouble(row.Cells("DebitAmt").Value)
                        Catch ex As Exception

                        End Try

                    ElseIf Chk_Dr_Amt_as_CC_DR.Checked = False Then

                    End If
                Catch ex As Exception

                End Try


                dtPreview.Rows.Add(dtr)
            Next
            'Sort the the files based on sales / purchases here
            Try
                ' Whether to sort depends on the last row's voucher type alone. CopyToDataTable
                ' throws when there are no rows; that is caught and dtPreview stays unsorted. Rows
                ' with an empty Credit get a Val of 0 and sort after credited rows that have the
                ' same SlNo.
                If strVchType = "Purchase" Or strVchType = "Purchases" Or strVchType = "Credit Note" Then
                    ' Every preview column was added without a type, so SlNo and Credit are sorted by
                    ' their numeric values: SlNo 2 comes before 10, and Credit 100 ranks above 90.
                    dtPreview = dtPreview.AsEnumerable().OrderBy(Function(r) Val(r("SlNo").ToString)).ThenByDescending(Function(r) Val(r("Credit").ToString)).CopyToDataTable()
                End If

            Catch ex As Exception

            End Try
            ' EndPrb runs on both the success path and the error path; on error it runs before the
            ' message box is shown.
            GlobalVariable1.EndPrb()

        Catch ex As Exception
            GlobalVariable1.EndPrb()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
