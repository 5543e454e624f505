' Cleans up the ledger worksheet that is active in Excel. FillFromAbove finds the Date,
' LedgerName, VoucherType and VoucherNumber columns by their row-1 headers. It fills blank cells
' from row 3 down with the value above them, then turns those formulas into plain values. EmpRow
' deletes rows with no content, and EmpCol deletes columns whose only content is the header. All
' three work through the active sheet and Excel's current selection, and they swallow any errors.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub FillFromAbove()
        STartProgressBar()
        Dim CostCenterCol As New List(Of String)
        Dim LedgerSheet As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        CostCenterCol.Clear()
        CostCenterCol.Add("Date")
        CostCenterCol.Add("LedgerName")
        CostCenterCol.Add("VoucherType")
        CostCenterCol.Add("VoucherNumber")

        Dim strCenterGroup As String = Nothing
        Dim group = Nothing
        Dim AmtColNo As Integer = 0
        ' The used-range row count is the last row of each fill range, so 50 used rows gives rows
        ' 3 to 50.
        Dim YeilColNo As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim ColumnWidth As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
        For Item As Integer = 0 To CostCenterCol.Count - 1
            strCenterGroup = CostCenterCol.Item(Item).ToString()
            ' Headers are compared after stripping everything but letters, digits and underscores,
            ' so a header "Voucher Type" matches "VoucherType".
            group = Regex.Replace(strCenterGroup, "[^A-Za-z0-9_]", "")
            AmtColNo = 0
            Try
                Dim ColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                Dim value As String = Nothing
                For ColNo As Integer = 1 To ColCount
                    value = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, ColNo).Value
                    ' An empty header cell becomes "" so that it can be compared.
                    value = Regex.Replace(If(value, ""), "[^A-Za-z0-9_]", "")
                    If value = group Then
                        AmtColNo = ColNo
                        Exit For
                    End If
                Next
            Catch
            End Try
            ' A column whose header is not found is skipped.
            If AmtColNo = 0 Then Continue For
            Globals.ThisAddIn.Application.Worksheets(LedgerSheet).Select()

            Dim srcRange As Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, AmtColNo), Globals.ThisAddIn.Application.Cells(YeilColNo, AmtColNo))

            srcRange.Select()
            Dim CellFormat As String = Nothing
            ' Selecting srcRange makes its row-3 cell active, and that cell's number format is
            ' reapplied to the filled cells later.
            CellFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat
            Dim cellstr As String = Nothing
            Try
                For Each rowSrc As Range In srcRange
                    cellstr = rowSrc.Value
                    ' Cells whose text is empty are cleared outright, so that the blanks search
                    ' below picks them up.
                    If cellstr = "" Then
                        rowSrc.Clear()
                    End If
                Next
            Catch ex As Exception
            End Try

            Dim firstEmptyCellRow As Integer = 1
            srcRange.Select()
            Try
                For Each rowSrc As Range In srcRange
                    cellstr = rowSrc.Value
                    If cellstr = "" Then
                        ' An address such as "$C$7" splits into "", "C" and "7", so index 2 is the
                        ' row number. If no empty cell is found, the row stays 1.
                        firstEmptyCellRow = Split(rowSrc.Address, "$")(2)
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.Worksheets(LedgerSheet).Select()

            Dim srcRange1 As Range = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(firstEmptyCellRow, AmtColNo), Globals.ThisAddIn.Application.Cells(YeilColNo, AmtColNo))


            srcRange1.Select()
            Try
                ' SpecialCells raises an error when the range has no blanks. The Catch then skips
                ' the rest of this column's fill.
                Globals.ThisAddIn.Application.Selection.SpecialCells(XlCellType.xlCellTypeBlanks).Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                ' "=R[-1]C" points at the cell directly above. A run of blanks therefore chains up
                ' to the nearest filled cell, and every blank takes that value.
                Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"
                ' Assigning the range's value back to itself replaces the fill formulas with their
                ' results.
                srcRange1.Value = srcRange1.Value
                Globals.ThisAddIn.Application.Selection.NumberFormat = CellFormat
                Globals.ThisAddIn.Application.Columns("A:A").Select()
                Globals.ThisAddIn.Application.Selection.NumberFormat = "m/d/yyyy"
                Globals.ThisAddIn.Application.Cells(1, 1).select()
            Catch aa As Exception
            End Try
        Next
    End Sub

    Private Sub EmpRow()
        Try

            ' The last used row is the used range's first row plus its row count minus one.
            Dim SizeVar As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            ' Rows are walked bottom-up, so a deletion never shifts rows that have not been
            ' checked yet.
            For LRowIndex = SizeVar To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(LRowIndex)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(LRowIndex).entirerow.delete
                End If
            Next
            ' EndPrb is called on both the normal path and the error path.
            EndPrb()
        Catch ex As Exception
            EndPrb()

        End Try
    End Sub

    Private Sub EmpCol()
        Try
            Dim SizeVar As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count
            ' Columns are walked right to left for the same reason as the rows in EmpRow.
            For LRowIndex = SizeVar To 1 Step -1
                ' A count of one with a non-empty row-1 cell means the header is the column's only
                ' content.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(LRowIndex)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, LRowIndex).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(LRowIndex).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
