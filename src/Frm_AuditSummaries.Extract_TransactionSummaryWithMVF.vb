' Builds a per-ledger summary of the active sheet's Debit and Credit columns by running a grouped
' SQL query against the saved workbook, then turns the result into a formatted sheet. The query
' text goes into gREQryStr and the workbook path into s. Once FrmResultsEarlyBinding returns True
' and cDs.Tables(0) has rows, FrmNavigate's LoadClassify and ExportToExcel produce the sheet. That
' sheet is renamed, styled and given a NetAmount column whose formulas are replaced by their
' values. Alerts and screen updating are switched off here and not switched back on.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Win32
Imports System.Data.OleDb

Imports VB = Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Windows.Forms
Imports System.Web

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form
    Private Sub Extract_TransactionSummaryWithMVF()
        Try
            ' Alerts are off so the Save below and the sheet renames do not stop for confirmation
            ' prompts.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            STartProgressBar()
            Dim strActiveSheetName As String
            strActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "DayBook_Extract"
            Dim sql As String = Nothing
            ' Each MVF value is the max-to-min spread as a percentage of the max: with Max 500 and
            ' Min 100 it is (500-100)*100/500 = 80. When Max is 0, IIf gives Null, so the result
            ' is Null rather than a division by zero. IsNull never returns Null, so the Count
            ' includes every row in the group.
            sql = "Select [LedgerName],Count(isnull([LedgerName])) as CountOfLedgerName,Round(Sum([Debit]),2) as [SumOfDebit]," &
                    "Avg([Debit]) as [AvgOfDebit],Min([Debit]) as [MinOfDebit],Max([Debit]) as [MaxOfDebit],((Max([Debit]) - Min([Debit])) * 100 / IIf(Max([Debit]) = 0, Null, Max([Debit]))) as [MVF_Debit]," &
                    "Round(Sum([Credit]),2) as [SumOfCredit],Avg([Credit]) as [AvgOfCredit],Min([Credit]) as [MinOfCredit],Max([Credit]) as [MaxOfCredit]," &
                    "((Max([Credit]) - Min([Credit])) * 100 / IIf(Max([Credit]) = 0, Null, Max([Credit]))) as [MVF_Credit] From [" & strActiveSheetName & "$] Group By [LedgerName] Order By [LedgerName] Asc"

            ' The query is passed on through the shared field gREQryStr, not as a parameter.
            gREQryStr = sql

            Dim strSheetName As String = ""
            ' The query reads the workbook's file, so the sheet just written is saved first.
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            ' s carries the path of the workbook that was just saved, as the data source for the
            ' query.
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim myFsl As New FrmNavigate
            With myFsl
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result ends the run with only a message, so no summary sheet is
                    ' made.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    .LoadClassify()

                    .ExportToExcel()
                    ' The exported sheet is expected to be active at this point, and its name is
                    ' kept for the steps below.
                    strSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            myFsl = Nothing
            ' An export that made no sheet leaves the source sheet active; it is left as it was.
            If strSheetName = strActiveSheetName Then
                EndProgressBar()
                Exit Sub
            End If

            Try
                Globals.ThisAddIn.Application.Sheets(strSheetName).Select()

                Try
                    ' If the name is taken, the current second is appended, e.g.
                    ' "Transaction_Summary37". If that also fails, the sheet keeps whatever name
                    ' the export gave it.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary"
                Catch ex As Exception
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary" & Now.Second
                    Catch ex1 As Exception

                    End Try
                End Try

                '#Save this Sheet Name
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                ' In query order, A is LedgerName and B is the count, so C:L are the ten numeric
                ' columns from SumOfDebit to MVF_Credit.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:L").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                ' Replaces the CountOfLedgerName header with a shorter label.
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        'Set Cell Range A1 and select it
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last filled header cell on the right, so only
            ' the header row is centred.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception

        End Try

        'Add Column for Debit - Credit in Excel
        Try
            Dim LastRow As Integer
            ' The used-range row count serves as the last data row, which holds only while the
            ' data starts in row 1.
            LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            Globals.ThisAddIn.Application.ActiveSheet.Range("M1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select()
            ' From column M, RC[-10] is C (SumOfDebit) and RC[-5] is H (SumOfCredit). A ledger
            ' with 1500 debit and 400 credit therefore gets 1100.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-10]-RC[-5]"

            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select()
            Try
                ' With only one data row, the destination is M2 alone. The error that AutoFill
                ' raises then is ignored, and the single formula stays.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("M2:M" & LastRow & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("M2:M" & LastRow & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("M2").Select()

            ' Pasting values over the formulas makes NetAmount fixed numbers that no longer follow
            ' later edits to C or H.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("M:M").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

    End Sub
End Class
