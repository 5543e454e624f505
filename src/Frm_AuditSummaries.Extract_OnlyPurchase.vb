' Builds a per-ledger summary of the active worksheet and formats it as a new sheet. A grouping
' query on the sheet's Particulars column gets a row count, rounded debit and credit sums, and
' minimum and maximum amounts. The query is stored in gREQryStr, and a FrmNavigate instance loads
' and exports the result. The exported sheet is then renamed, reformatted, given group columns and
' a NetAmount column, and filtered, and a blank second row is removed. Errors before the export
' end the progress bar and show a message, while each later formatting block swallows its own
' errors so the steps after it still run.
Imports System.Data
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.Constants
Imports System.Math
Imports System.Windows.Forms

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form


    Private Sub Extract_OnlyPurchase()
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim wsname As String = Globals.ThisAddIn.Application.ActiveSheet.Name
            gFName = "DayBook_Extract"
            Dim qrystr3 As String = Nothing
            ' The sheet name plus "$" is used as the table, so the query reads the active
            ' worksheet itself. Counting IsNull([Particulars]) instead of the column counts every
            ' row in a group, since the function gives a non-null value for each row.
            qrystr3 = "Select [Particulars] as LedgerName,Count(isnull([Particulars])) as CountOfLedgerName,Round(Sum([DebitAmount]),2) as [SumOfDebit], Round(Sum([CreditAmount]),2) as [SumOfCredit],Min([DebitAmount]) As [Min_Debit], Max([DebitAmount]) As [Max_Debit], Min([CreditAmount]) As [Min_Credit], Max([CreditAmount]) As [Max_Credit] FROM [" & wsname & "$]  Group By [Particulars] Order By [Particulars] Asc" ' To excel "
            gREQryStr = qrystr3
            Dim sheetName As String = ""
            ' Keeps the workbook's full path in the shared field s.
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim frm As New FrmNavigate

            With frm
                If FrmResultsEarlyBinding() Then
                    ' cDs is checked only after FrmResultsEarlyBinding returns True. With zero
                    ' rows the method stops here, before any sheet is renamed.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' The sheet active after the export is remembered by name so the next block
                    ' can reselect it before renaming.
                    sheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Else
                    EndProgressBar()
                    Exit Sub
                End If
            End With
            Try
                ' Selects the sheet the export made before renaming and formatting it.
                Globals.ThisAddIn.Application.Sheets(sheetName).Select()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Summary"
                Catch ex As Exception
                    ' Renaming fails if a PurchaseReg_Summary sheet already exists, so the current
                    ' second (0–59) is appended, giving names like PurchaseReg_Summary37. A second
                    ' clash falls to the empty Catch below.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "PurchaseReg_Summary" & Now.Second
                End Try
                ' Org_SheetName keeps the sheet's final name for other code that reads this shared
                ' field.
                Org_SheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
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
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Extends the selection from A1 rightward to the last filled cell of the header row,
            ' so only the headers are centred.
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = xlCenter
                .VerticalAlignment = xlCenter
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = xlContext
                .MergeCells = False
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try


        ' The following block cuts columns E:F and inserts them before column B. The moved pair
        ' then sits in B:C and is left-aligned, and the columns that were in B onward shift right
        ' by two.
        Call Add_ParentAndPrimaryGroup()
        Try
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

            ' UsedRange's row count is taken as the last data row, which assumes the used range
            ' starts at row 1. For example, 50 rows fill the formula down G2:G50.
            Dim rows As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetAmount"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            ' NetAmount is column E minus column F in the same row. For example, E2 = 1000 and F2
            ' = 250 give 750 in G2.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & rows & ""))
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & rows & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            ' Pasting values over the filled range turns the formulas into fixed numbers, so later
            ' edits to columns E or F do not change NetAmount.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' Turns on AutoFilter for the region around A1, with row 1 as the header.
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Try
            ' A second row with A2, B2 and C2 all empty is treated as blank and deleted. An error
            ' while reading these cells is swallowed.
            If Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Value = "" And Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Value = "" Then
                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Delete()
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
