' Summarises the transaction rows in dgv_SalesData into dgv_Statistics, and also handles
' cancelling the dialog and animating its progress bar inside the Excel add-in. GetStatistics
' first removes fully blank grid rows while copying the remaining rows into a string-typed
' DataTable. It then derives counts, totals and the date range, each step in its own Try, so a
' failed step leaves its value at the type default and the later steps still run. Per-party
' figures come from grouping that DataTable by PartyName and are appended after eight fixed
' summary rows. Cancelling deletes the worksheet named by copySheetName, reselects the one named
' by ActivesheetSheetName, and turns Excel's alerts and screen updating back on before closing.
Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

#Region "Cancel Button"
    Private Sub btn_Cancel_Click(sender As System.Object, e As System.EventArgs) Handles btn_Cancel.Click
        Try
            ' Each Excel step has its own Try, so a missing copy sheet does not stop the original
            ' sheet being reselected, and neither failure stops alerts and screen updating from
            ' being restored.
            Try
                Globals.ThisAddIn.Application.Worksheets(copySheetName).Delete()
            Catch ex As Exception

            End Try
            Try
                Globals.ThisAddIn.Application.Worksheets(ActivesheetSheetName).Select()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Me.Close()
        Catch ex As Exception
            ' Closing is repeated here so the dialog still closes if restoring Excel's settings
            ' throws.
            Me.Close()
        End Try
    End Sub

#End Region

#Region "Timer Event"
    ''' <summary>
    ''' Draws the rounded percentage centred over the bar; for Value 25 and Maximum 200 the ratio is
    ''' 12.5, which CInt rounds to even, giving "12%". The text is painted through CreateGraphics,
    ''' so it is not kept and vanishes on the bar's next repaint.
    ''' </summary>
    Private Sub UpdatePBar()
        Dim percent As String = CInt(ProgressBar1.Value / ProgressBar1.Maximum * 100).ToString() & "%"
        Dim objGraphic As Graphics = Me.ProgressBar1.CreateGraphics()
        Dim strLength As SizeF = objGraphic.MeasureString(percent, Me.ProgressBar1.Font, Me.ProgressBar1.Width)
        ' Centring subtracts half the measured text size from half the bar size on each axis.
        Dim xloc As Single = CSng(Me.ProgressBar1.Width / 2 - strLength.Width / 2)
        Dim yloc As Single = CSng(Me.ProgressBar1.Height / 2 - strLength.Height / 2)
        objGraphic.DrawString(percent, Me.ProgressBar1.Font, Brushes.Black, xloc, yloc)
        objGraphic.Dispose()
    End Sub
    ''' <summary>
    ''' Each tick advances the bar one step. Refresh repaints the bar synchronously before
    ''' UpdatePBar draws on top, so swapping those two calls would erase the percentage text. The
    ''' timer is switched off once Value reaches Maximum.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Me.ProgressBar1.Increment(1)
        Me.ProgressBar1.Refresh()
        UpdatePBar()
        If Me.ProgressBar1.Value = Me.ProgressBar1.Maximum Then
            Me.Timer1.Enabled = False
        End If
    End Sub

#End Region

    Protected Sub GetStatistics()

        ' Clearing first means the eight summary rows added later land at indices 0 to 7, which
        ' the fixed Rows(n) indexing below relies on.
        dgv_Statistics.Rows.Clear()
        Dim NoOfTrans As Integer, TransEndDt As Date, TransStartDt As Date, DebCount As Integer, CreCount As Integer, BlankCount As Integer
        Dim SumDebits As Double = 0.0, SumCredits As Double = 0.0
        Dim TotaSumDeb As Double = 0.0, TotalSumCre As Double = 0.0

        ' dtTemp mirrors the sales grid's columns by Name, with HeaderText as caption. Columns.Add
        ' without a type creates String columns, so every copied cell value is held as text, which
        ' the Compute filters comparing against '' depend on.
        Dim dtTemp As New DataTable
        For Each dr As DataGridViewColumn In dgv_SalesData.Columns
            dtTemp.Columns.Add(dr.Name)
            dtTemp.Columns(dr.Name).Caption = dr.HeaderText
        Next

        ' ''Removing all blank lines which will have only sl.no
        For Each rw As DataGridViewRow In dgv_SalesData.Rows.Cast(Of DataGridViewRow).ToList()
            ' The loop walks a ToList copy of the rows because RemoveAt changes the grid's row
            ' collection during the loop, which would break direct enumeration of it.
            Dim dtRw As DataRow = dtTemp.NewRow
            For Each dc As DataColumn In dtTemp.Columns
                ' SlNo is left out so a row holding only a serial number concatenates to an empty
                ' string and counts as blank.
                If dc.ColumnName <> "SlNo" Then dtRw(dc.ColumnName) = rw.Cells(dc.ColumnName).Value
            Next
            Dim lst As New List(Of Object)(dtRw.ItemArray) ' Returns an array of all of the row's values
            Dim result As String = Nothing
            For Each o In lst
                result &= o.ToString
            Next
            ' Blank rows are removed from the grid itself, not just skipped, so the grid-based
            ' queries below never see them.
            If String.IsNullOrEmpty(result) Then
                dgv_SalesData.Rows.RemoveAt(rw.Index)
            Else
                dtTemp.Rows.Add(dtRw)
            End If

        Next


        ' ''creating table for party and its Sum of Debits and Sum of Credit
        Dim dtPartyWiseSum As New DataTable
        ' One row per party: name, debit total, credit total and row count. These untyped columns
        ' hold strings, which the display loop later compares with 0 through late binding.
        dtPartyWiseSum.Columns.Add("LedgerName")
        dtPartyWiseSum.Columns.Add("DtAmount")
        dtPartyWiseSum.Columns.Add("CrAmount")
        dtPartyWiseSum.Columns.Add("Count")

        '' '''inserting sum of Debit and Credit for each party in  new dt'dtPartyWiseSum'
        Try
            ' Grouping on an anonymous type with a Key property puts rows with equal PartyName
            ' strings in one group.
            Dim queryGrouped =
                From row In dtTemp.AsEnumerable()
                Group By dateGroup = New With {Key .PartyName = row.Field(Of String)("PartyName")} Into Group

            For Each Group In queryGrouped
                Dim dtG As New DataTable
                dtG = Group.Group.CopyToDataTable()
                Dim DtTotl As Double
                Dim CrTotl As Double
                Try
                    ' The plain sum throws if any DebitAmt text does not convert, such as an empty
                    ' string. The fallback then sums only IsNumeric values, so "100", "" and
                    ' "50.5" give 150.5. If that also fails, the total becomes 0.
                    Try
                        ''DtTotal
                        DtTotl = CDbl((From r In dtG Select Convert.ToDouble(r("DebitAmt"))).Sum())
                    Catch ex As Exception
                        DtTotl = (From r In dtG Where IsNumeric(r("DebitAmt")) Select Convert.ToDouble(r("DebitAmt"))).Sum()
                    End Try
                Catch ex As Exception
                    DtTotl = 0.0
                End Try

                Try
                    ' Credits use the same two-stage sum as debits, on the CreditAmount column.
                    Try
                        ''CrTotal
                        CrTotl = CDbl((From r In dtG Select Convert.ToDouble(r("CreditAmount"))).Sum())
                    Catch ex As Exception
                        CrTotl = (From r In dtG Where IsNumeric(r("CreditAmount")) Select Convert.ToDouble(r("CreditAmount"))).Sum()
                    End Try
                Catch ex As Exception
                    CrTotl = 0.0
                End Try

                ' The party name is taken from the group's first row, since every row in a group
                ' shares it. The count is the number of rows in the group.
                dtPartyWiseSum.Rows.Add()
                dtPartyWiseSum.Rows(dtPartyWiseSum.Rows.Count - 1)(0) = dtG.Rows(0)("PartyName") ''party name
                dtPartyWiseSum.Rows(dtPartyWiseSum.Rows.Count - 1)(1) = DtTotl ''totaldebittotal
                dtPartyWiseSum.Rows(dtPartyWiseSum.Rows.Count - 1)(2) = CrTotl ''totalcredit
                dtPartyWiseSum.Rows(dtPartyWiseSum.Rows.Count - 1)(3) = dtG.Rows.Count
            Next

        Catch ex As Exception

        End Try

        ''totalcount of rows
        Try
            ' The transaction count is the SlNo value of the last grid row, not a count of rows;
            ' if it is missing or not numeric, NoOfTrans stays 0.
            NoOfTrans = CInt(dgv_SalesData.Rows(dgv_SalesData.Rows.Count - 1).Cells("SlNo").Value)
        Catch ex As Exception

        End Try

        ''endingdate
        Try
            ' One TrDate that cannot convert makes Max or Min throw, which leaves the default Date
            ' value for that end of the range.
            Dim MaxEndDate As Date = (From r As DataGridViewRow In dgv_SalesData.Rows Select Convert.ToDateTime(r.Cells("TrDate").Value)).Max()
            TransEndDt = MaxEndDate
        Catch ex As Exception

        End Try

        ''beginning date
        Try
            Dim MaxStartDate As Date = (From r As DataGridViewRow In dgv_SalesData.Rows Select Convert.ToDateTime(r.Cells("TrDate").Value)).Min()
            TransStartDt = MaxStartDate
        Catch ex As Exception

        End Try

        ''count of debits
        Try
            Try
                Dim CountOfDebits As Integer = (From r As DataGridViewRow In dgv_SalesData.Rows Where Convert.ToDouble(r.Cells("DebitAmt").Value) <> 0).Count()
                DebCount = CountOfDebits
            Catch ex As Exception
                DebCount = Convert.ToInt32(dtTemp.Compute("COUNT([DebitAmt])", "[DebitAmt] <> '' "))
            End Try
        Catch ex As Exception

        End Try

        ''sum of debits
        Try
            Try
                ' The debit sum reads the grid first and, on a conversion failure, sums only
                ' IsNumeric values from dtTemp.
                Dim DebitsTotal As Double = (From r As DataGridViewRow In dgv_SalesData.Rows Select Convert.ToDouble(r.Cells("DebitAmt").Value)).Sum()
                SumDebits = DebitsTotal
            Catch ex As Exception
                SumDebits = (From x In dtTemp Where IsNumeric(x("DebitAmt")) Select Convert.ToDouble(x("DebitAmt"))).Sum()
            End Try
        Catch ex As Exception

        End Try

        ''count of credits
        Try
            Try
                ' Credits are counted like debits: a nonzero CreditAmount in the grid or, on
                ' failure, a non-empty string in dtTemp.
                Dim CountOfCredits As Integer = (From r As DataGridViewRow In dgv_SalesData.Rows Where Convert.ToDouble(r.Cells("CreditAmount").Value) <> 0).Count()
                CreCount = CountOfCredits
            Catch ex As Exception
                CreCount = Convert.ToInt32(dtTemp.Compute("COUNT([CreditAmount])", "[CreditAmount] <> '' "))
            End Try
        Catch ex As Exception

        End Try

        ''Sum of credits
        Try
            Try
                ' The credit sum uses the same grid-first, IsNumeric-fallback pattern as the debit
                ' sum.
                Dim CreditsTotal As Double = (From r As DataGridViewRow In dgv_SalesData.Rows Select Convert.ToDouble(r.Cells("CreditAmount").Value)).Sum()
                SumCredits = CreditsTotal
            Catch ex As Exception
                SumCredits = (From x In dtTemp Where IsNumeric(x("CreditAmount")) Select Convert.ToDouble(x("CreditAmount"))).Sum()
            End Try
        Catch ex As Exception

        End Try

        ' '' count of blank rows
        Try
            Dim str As String = Nothing
            For i As Integer = 0 To dtTemp.Rows.Count - 1
                Dim List As New List(Of Object)(dtTemp.Rows(i).ItemArray) ' Returns an array of all of the row's values
                For Each o In List
                    str &= o.ToString
                Next
                If String.IsNullOrEmpty(str) Then
                    BlankCount += 1
                End If
            Next
        Catch ex As Exception

        End Try
        ' The whole display runs in one Try, so an exception partway through leaves only the rows
        ' added up to that point.
        Try
            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(0).Cells("Col1").Value = "No. Of Transactions"
            dgv_Statistics.Rows(0).Cells("Col2").Value = NoOfTrans

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(1).Cells("Col1").Value = "Trans. Begin Date"
            ' Dates are formatted with the pattern held in GlobalVariable1.SystemDateFormat.
            dgv_Statistics.Rows(1).Cells("Col2").Value = TransStartDt.ToString(GlobalVariable1.SystemDateFormat)

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(2).Cells("Col1").Value = "Trans. End Date"
            dgv_Statistics.Rows(2).Cells("Col2").Value = TransEndDt.ToString(GlobalVariable1.SystemDateFormat)

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(3).Cells("Col1").Value = "No. of Debits"
            dgv_Statistics.Rows(3).Cells("Col2").Value = DebCount

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(4).Cells("Col1").Value = "Sum of Debits"
            ' Sums are rounded to two places and then formatted "N2", which adds group separators
            ' for the current culture, so 1234.567 shows as 1,234.57 where comma grouping applies.
            dgv_Statistics.Rows(4).Cells("Col2").Value = Math.Round(SumDebits, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(5).Cells("Col1").Value = "No. of Credits"
            dgv_Statistics.Rows(5).Cells("Col2").Value = CreCount

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(6).Cells("Col1").Value = "Sum of Credits"
            dgv_Statistics.Rows(6).Cells("Col2").Value = Math.Round(SumCredits, 2).ToString("N2")

            dgv_Statistics.Rows.Add()
            dgv_Statistics.Rows(7).Cells("Col1").Value = "No. Of Blank Rows"
            dgv_Statistics.Rows(7).Cells("Col2").Value = BlankCount

            ' Each party adds two rows: its row count and one amount. The credit total is shown
            ' when the debit total is 0; otherwise the debit total is shown when the credit total
            ' is 0. When both are nonzero the amount cell stays empty, and when both are 0 it
            ' shows the credit value.
            For dtRowIndex As Integer = 0 To dtPartyWiseSum.Rows.Count - 1
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(dgv_Statistics.Rows.Count - 1).Cells("Col1").Value = "No. Of " & dtPartyWiseSum.Rows(dtRowIndex)(0).ToString
                dgv_Statistics.Rows(dgv_Statistics.Rows.Count - 1).Cells("Col2").Value = dtPartyWiseSum.Rows(dtRowIndex)(3).ToString
                dgv_Statistics.Rows.Add()
                dgv_Statistics.Rows(dgv_Statistics.Rows.Count - 1).Cells("Col1").Value = "Sum Of " & dtPartyWiseSum.Rows(dtRowIndex)(0).ToString
                If dtPartyWiseSum.Rows(dtRowIndex)(1) = 0 Then
                    dgv_Statistics.Rows(dgv_Statistics.Rows.Count - 1).Cells("Col2").Value = dtPartyWiseSum.Rows(dtRowIndex)(2)
                ElseIf dtPartyWiseSum.Rows(dtRowIndex)(2) = 0 Then
                    dgv_Statistics.Rows(dgv_Statistics.Rows.Count - 1).Cells("Col2").Value = dtPartyWiseSum.Rows(dtRowIndex)(1)
                End If
            Next

            ' Right-aligning Col2 and sizing to all cells is done after every row is in place, so
            ' the sizes cover the final contents.
            dgv_Statistics.Columns("Col2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            dgv_Statistics.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgv_Statistics.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        Catch ex As Exception
        End Try
    End Sub
End Class
