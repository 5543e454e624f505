' Builds a grouped query over the active sheet that, for each LedgerName, returns a row count and
' the sum, average, minimum and maximum of Debit and Credit, plus a spread percentage for each
' side. The query is stored in gREQryStr before FrmResultsEarlyBinding is called, and the row
' count of cDs.Tables(0) is checked afterwards. When rows exist, FrmNavigate's LoadClassify and
' ExportToExcel run in that order. The resulting sheet is renamed and formatted, and a NetAmount
' column is added in M. Errors up to the rename show a message and stop; errors in the later
' formatting steps are ignored.
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

#Region "UserDefine_Function"

    Private Sub Extract_TransactionSummaryWithMVF()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim sheetname As String
            ' Capture the source sheet name before the export changes the active sheet. The query
            ' reads it as [name$].
            sheetname = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            '=================================================================

            Dim sStr As String = Nothing
            ' The twelve output columns fall in A to L in this order: LedgerName, count, then sum,
            ' avg, min, max and MVF for Debit, then the same five for Credit. MVF is (max minus
            ' min) times 100 over max; for example, max 1000 and min 250 give 750 times 100 over
            ' 1000, which is 75. A zero max is replaced by Null, so the division gives Null for
            ' that ledger instead of failing.
            sStr = "Select " &
                "[LedgerName]," &
                "Count(isnull([LedgerName])) as CountOfLedgerName," &
                "Round(Sum([Debit]),2) as [SumOfDebit]," &
                "Avg([Debit]) as [AvgOfDebit]," &
                "Min([Debit]) as [MinOfDebit]," &
                "Max([Debit]) as [MaxOfDebit]," &
                "((Max([Debit]) - Min([Debit])) * 100 / IIf(Max([Debit]) = 0, Null, Max([Debit]))) as [MVF_Debit]," &
                "Round(Sum([Credit]),2) as [SumOfCredit]," &
                "Avg([Credit]) as [AvgOfCredit]," &
                "Min([Credit]) as [MinOfCredit]," &
                "Max([Credit]) as [MaxOfCredit]," &
                "((Max([Credit]) - Min([Credit])) * 100 / IIf(Max([Credit]) = 0, Null, Max([Credit]))) as [MVF_Credit]" &
                " From [" & sheetname & "$] Group By [LedgerName]" &
                " Order By [LedgerName] Asc"
            '=================================
            gREQryStr = sStr
            Dim ReportSheetName As String = ""
            '-------------------------------------------------
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FrmNavigate1 As New FrmNavigate
            With FrmNavigate1
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result stops before LoadClassify and ExportToExcel, so no report
                    ' sheet is created.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    '===================================
                    .ExportToExcel()
                    ' The export leaves the new report sheet active.
                    ReportSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            '-------------------------------------------------
            Try
                ' Selecting by the captured name puts the export sheet back in front before the
                ' rename, which works through ActiveSheet.
                Globals.ThisAddIn.Application.Sheets(ReportSheetName).Select
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary"
                Catch ex As Exception
                    ' Sheet names must be unique in the workbook, so the fallback appends the
                    ' current second.
                    Try
                        ' Now().Second is 0 to 59. If this name is also taken, the error is
                        ' swallowed and the sheet keeps the name the export gave it.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary" & Now().Second
                    Catch ex1 As Exception

                    End Try
                End Try
                ' Org_SheetName records the name that actually stuck, so it can be the export's
                ' own name when both renames fail.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Columns C to L hold the ten numeric result columns after LedgerName and the
                ' count.
                Globals.ThisAddIn.Application.Columns("C:L").Select
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' B1 holds the query's CountOfLedgerName header, which is shortened to Count.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

            '=============================================
        Catch ex As Exception
            ' Failures before and during the export land here, and the method stops before the
            ' header and NetAmount steps.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' Errors in header formatting are swallowed, so the NetAmount step below still runs.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' NetAmount is not written yet, so End(xlToRight) from A1 stops at the last query
            ' header, L1 when all twelve headers are filled.
            With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                .Select
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                    .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
                    .MergeCells = False
                End With
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try
        Try
            Dim RowCount As Integer
            With Globals.ThisAddIn.Application.ActiveSheet
                ' The used range includes header row 1. Its row count equals the last data row
                ' only while the used range begins at row 1.
                RowCount = .UsedRange.Rows.Count
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("M1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select
            ' Column M is 13, so RC[-10] is column C (SumOfDebit) and RC[-5] is column H
            ' (SumOfCredit): net equals debit total minus credit total. This holds only while the
            ' query's column order is kept and output starts in column A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-10]-RC[-5]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select
            ' With a single ledger, RowCount is 2 and only M2 has the formula, so AutoFill is
            ' skipped. With a header and 10 ledgers, the fill covers M2:M11.
            If RowCount > 2 Then Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("M2:M" & CStr(RowCount) & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2:M" & CStr(RowCount) & "").Select
            ' The copy and paste-values step turns the filled formulas into fixed numbers, so the
            ' net stays correct if columns are later moved or deleted.
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            ' Clearing CutCopyMode drops the copy marquee left by the copy above.
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("M:M").EntireColumn.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try

    End Sub
#End Region
End Class
