' Builds a per-ledger summary of the active worksheet's day-book rows and turns it into a
' formatted "Transaction_Summary" sheet. It puts a grouping query on the active sheet into shared
' form state, and the results routine fills the shared dataset from that query. The navigation
' form then classifies the result and exports it to a new active sheet. That sheet is renamed, its
' number and header columns are formatted, and a NetAmount column of static values (debit total
' minus credit total) is inserted.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms
Imports System.Security
Imports System.Xml.Serialization
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports System.Linq

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

#Region "Subs--------------------------------------"
    ''' <summary>
    ''' Runs in three Try blocks: the first exits the sub on any error, but the header formatting
    ''' and NetAmount steps swallow their errors, so a failure there leaves the sheet partly
    ''' formatted without telling the user.
    ''' </summary>
    Private Sub Extract_TransactionSummary()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim AC_ActiveSheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name


            GFName = "DayBook_Extract"
            Dim SqlQuery As String = Nothing
            ' Names the source sheet as "[SheetName$]", so the query reads the sheet that was
            ' active when the sub started. It returns one row per ledger with debit and credit
            ' totals rounded to two places, plus the minimum and maximum of each, in ascending
            ' ledger order.
            SqlQuery = "Select [LedgerName],Count(IsNull([LedgerName])) As CountOfLedgerName,Round(Sum([Debit]),2) as [SumOfDebit], " +
                        "Round(Sum([Credit]),2) as [SumOfCredit],Min([Debit]) As [Min_Debit], Max([Debit]) As [Max_Debit], Min([Credit]) As [Min_Credit], Max([Credit]) As [Max_Credit] " +
                         "From [" + AC_ActiveSheetName + "$] " +
                         "Group By [LedgerName] Order By [LedgerName] Asc"

            ' Puts the query in shared state, which the results call below reads instead of taking
            ' it as a parameter.
            gREQryStr = SqlQuery


            Dim qryWiseActiveSheetName As String
            Dim qrySheet As String = ""
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim frm As New FrmNavigate
            With frm
                If FrmResultsEarlyBinding() Then

                    ' The check reads the shared dataset, which the results call has just filled.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If


                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    frm.LoadClassify()
                    frm.ExportToExcel()
                    ' The export is expected to leave its output sheet active, so the active name
                    ' at this point identifies the summary sheet.
                    qrySheet = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            ' An export that made no sheet leaves the source sheet active; it is left as it was.
            If qrySheet = AC_ActiveSheetName Then
                EndProgressBar()
                Exit Sub
            End If
            Try
                qryWiseActiveSheetName = qrySheet

                Globals.ThisAddIn.Application.Sheets(qryWiseActiveSheetName).Select()
                Try
                    ' Renaming can fail, for example when a sheet with this name already exists.
                    ' The fallback appends the current second, such as "Transaction_Summary42". If
                    ' that also fails, the sheet keeps its export name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary"
                Catch ex As Exception
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Transaction_Summary" & Now.Second
                    Catch ex1 As Exception

                    End Try
                End Try
                ' Records whichever name the sheet finally has, so other code can find it by name.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Columns C and D hold SumOfDebit and SumOfCredit, following the query's column
                ' order.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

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
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Selects from A1 to the last filled header cell, so only the header row is centred.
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
            ' Read before the insert, and it includes the header row. With a used range that
            ' starts at row 1 and holds 10 ledgers, this is 11, so the fill below covers E2:E11.
            Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Select()
            ' Inserting at E shifts Min_Debit and the later columns right, so NetAmount sits
            ' directly after the two totals.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' The relative formula subtracts column D from column C in the same row. A debit total
            ' of 500 and a credit total of 200 give 300.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            Try
                ' With a single data row, E2:E2 equals the source range and the fill can raise an
                ' error. It is ignored because E2 already holds the formula.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRow))
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRow).Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
            ' Pasting the values over the formulas turns NetAmount into fixed numbers, so later
            ' edits to C or D do not change it.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").EntireColumn.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try
    End Sub
#End Region
End Class
