' Builds a ledger-wise summary of the active Excel worksheet. It queries that sheet grouped by
' ledger, passes the query to FrmResultsEarlyBinding through the shared field gREQryStr, and has a
' FrmNavigate instance classify the rows and export them to a new sheet. That sheet is renamed,
' formatted, and given a NetAmount column of debit minus credit stored as plain values. Excel
' alerts and screen updating are turned off first, and the progress bar is ended on the no-record,
' failed-query and error exits.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Public Class Frm_AuditSummarise_Report
    Inherits Form

#Region "Declaration"

#End Region

    Private Sub Extract_TransactionSummary()

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Call STartProgressBar()

            Dim SheetName As String

            SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "DayBook_Extract"

            Dim Qrystr As String = Nothing

            ' Counts each LedgerName's rows and sums its Debit and Credit, rounded to two places;
            ' the sheet is addressed as [Name$], the worksheet-as-table form.
            Qrystr = "Select [LedgerName],Count(isnull([LedgerName])) as CountOfLedgerName,Round(Sum([Debit]),2) as [SumOfDebit],Round(Sum([Credit]),2) as [SumOfCredit] From [" & SheetName & "$] Group By [LedgerName] Order By [LedgerName] Asc"

            gREQryStr = Qrystr

            Dim ActiveWorkSheet As String = ""

            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName

            Dim obj As New FrmNavigate

            With obj
                If FrmResultsEarlyBinding() = True Then

                    ' cDs.Tables(0) is read as the query result once FrmResultsEarlyBinding
                    ' returns True; an empty result stops here and nothing is exported.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        Call EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' The sheet active right after ExportToExcel is recorded so it can be
                    ' reselected and renamed below.
                    ActiveWorkSheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    Call EndProgressBar()
                    Exit Sub
                End If
            End With

            Try
                Globals.ThisAddIn.Application.Sheets(ActiveWorkSheet).Select()
                Try
                    ' The rename can fail, for example when a sheet with this name already exists.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary"
                Catch ex As Exception
                    Try
                        ' The fallback appends the current second, so at second 37 the name
                        ' becomes Transaction_Summary37; if that also fails, the sheet keeps its
                        ' exported name.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary" & Now.Second
                    Catch ex1 As Exception

                    End Try
                End Try

                ' Org_SheetName keeps the final name, whichever rename succeeded.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

                ' In query column order, C and D hold SumOfDebit and SumOfCredit, and B1 replaces
                ' the CountOfLedgerName header.
                Globals.ThisAddIn.Application.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.Range("A1").Select()

            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try

        Catch ex As Exception
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try


        ' Formatting only; any error here is ignored and the NetAmount step still runs.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last contiguous filled header cell.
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

        Try

            ' The used row count includes the header, so 10 ledgers give 11 and the formula range
            ' is E2:E11.
            Dim LastRowNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            '****Formulae
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' In R1C1 form this is column C minus column D on the same row, i.e. SumOfDebit minus
            ' SumOfCredit.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' AutoFill runs only with more than one data row; with LastRowNo 2, E2 is already the
            ' whole range.
            If LastRowNo > 2 Then Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRowNo))

            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRowNo).Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' Pasting values over the formulas leaves fixed numbers in column E instead of live
            ' references.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks _
                            :=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

    End Sub

End Class
