' Builds a per-ledger summary from the active worksheet and turns it into a formatted result
' sheet. A SQL query groups the rows by Particulars and computes a count, rounded debit and credit
' sums, and the min and max of each amount. The query runs through FrmResultsEarlyBinding and
' FrmNavigate, which export the result to a sheet. That sheet is then renamed, formatted, passed
' to Add_ParentAndPrimaryGroup, has two columns moved, and gains a NetAmount column holding values
' rather than formulas. Most formatting steps swallow their own errors, so one failed step does
' not stop the ones after it.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits Form

    Private Sub Extract_OnlySales()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()

            ' The sheet name is used as the query's table in the form [Name$], so the query reads
            ' the whole active worksheet.
            Dim TableName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

            GFName = "DayBook_Extract"
            Dim QueryStr As String = Nothing
            ' Count(isnull(...)) counts every row in a group, because isnull returns True or False
            ' rather than null.
            QueryStr = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit], Round(Sum([CreditAmount]),2) as [SumOfCredit],Min([DebitAmount]) As [Min_Debit], Max([DebitAmount]) As [Max_Debit], Min([CreditAmount]) As [Min_Credit], Max([CreditAmount]) As [Max_Credit] FROM [" & TableName & "$]  Group By  [Particulars] Order By [Particulars] Asc"

            ' gREQryStr and s are assigned before FrmResultsEarlyBinding is called, and cDs is
            ' read only after that call returns True.
            gREQryStr = QueryStr

            Dim Result_SheetName As String = ""

            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FrmRlst As FrmNavigate = New FrmNavigate
            With FrmRlst
                If FrmResultsEarlyBinding() = True Then
                    ' An empty result ends the progress bar and shows a message before leaving, as
                    ' the other early exit does.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False

                    FrmRlst.LoadClassify()
                    FrmRlst.ExportToExcel()

                    ' Whatever sheet is active after ExportToExcel is treated as the exported
                    ' result sheet.
                    Result_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With

            Try
                ' Selects the output sheet captured after the export before formatting it.
                Globals.ThisAddIn.Application.Sheets(Result_SheetName).Select()
                ' If the rename fails, for example because a sheet with that name already exists,
                ' the current second (0 to 59) is appended, giving a name such as
                ' SalesRegister_Summary37. If that rename also fails, the rest of this block is
                ' skipped silently.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesRegister_Summary"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "SalesRegister_Summary" & Now.Second
                End Try
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' In the query's column order, C and D hold SumOfDebit and SumOfCredit, and B
                ' holds the count, which is retitled "Count".
                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Count"
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Range("A1").Select()
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' Only a failure before the output sheet is formatted reaches this handler, which
            ' reports the error and stops all later steps.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 to the last filled cell on the right, so the centering
            ' applies to the header row only.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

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

        Add_ParentAndPrimaryGroup()

        Try
            ' Cutting E:F and inserting them before B moves those two columns to B:C and shifts
            ' the old B onward two columns right.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select()

            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Catch ex As Exception

        End Try

        Try
            Dim LastrowNo As Integer
            ' The used-range row count serves as the last data row because the data starts at row
            ' 1.
            LastrowNo = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            ' G is the column at E minus the column at F on the same row, so a row with 500 and
            ' 120 gets 380.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & LastrowNo & ""))

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & LastrowNo & "").Select()
            ' Pasting the filled formulas back as values keeps NetAmount fixed if neighbouring
            ' columns change later.
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Try
            ' When A2, B2 and C2 are all empty, row 2 is deleted so the first data row is not
            ' blank.
            If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End If
        Catch ex As Exception

        End Try

    End Sub
End Class
