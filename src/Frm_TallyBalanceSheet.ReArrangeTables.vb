' Reshapes an exported balance sheet on the active Excel worksheet through a chain of Select and
' Selection calls, so each step acts on whatever the step before it left selected. ReArrangeTables
' filters on blank cells, first in column C and then in column B, to indent or bold the matching
' labels in column A. It then styles the amount columns and the header row.
' ReArrangeTables4Summary drops column B, renames the remaining amount column and styles the
' two-column header the same way. Both end by inserting a header-styled "Assets" row above the
' first column A cell whose text contains "Assets".
Imports System.Windows.Forms.DataVisualization.Charting
Imports oExcel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_TallyBalanceSheet
    Inherits System.Windows.Forms.Form


    Private Sub ReArrangeTables()

        ' UsedRange.Rows.Count is a count of rows, used here as the last row number; the two agree
        ' only when the used range starts at row 1.
        Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' After each filter below, the visible cells of this range are selected, so the indent and
        ' the bold reach only the rows the filter shows.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow & "").Select()
        ' Criteria "=" keeps only rows whose column C (field 3 of A:C) is blank, with row 1 acting
        ' as the filter header.
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$C$" & LastRow & "").AutoFilter(Field:=3, Criteria1:="=")
        Globals.ThisAddIn.Application.CutCopyMode = False
        ' SpecialCells raises an error when no cell in the range is visible, so the empty catch
        ' skips the indent when no row matches.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow & "").SpecialCells(oExcel.XlCellType.xlCellTypeVisible).Select()
            ' Two calls of InsertIndent(1) raise the indent by two levels.
            Globals.ThisAddIn.Application.Selection.InsertIndent(1)
            Globals.ThisAddIn.Application.Selection.InsertIndent(1)
        Catch ex As Exception

        End Try
        ' The filter must be cleared here; otherwise the field 2 filter below would be added to
        ' the field 3 criterion and bold only rows blank in both columns.
        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()


        ' Rows blank in column B get their label made bold, with the same error handling as the
        ' indent step.
        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$C$" & LastRow & "").AutoFilter(Field:=2, Criteria1:="=")
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & LastRow & "").SpecialCells(oExcel.XlCellType.xlCellTypeVisible).Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:C").Select()
        ' The built-in Comma style gives both amount columns a thousands-separated number format.
        Globals.ThisAddIn.Application.Selection.Style = "Comma"

        ' The header is centered, unmerged and filled with color 65535; A1 is copied later so the
        ' inserted row takes this look.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:C1").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = oExcel.Constants.xlCenter
            .VerticalAlignment = oExcel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = oExcel.Constants.xlContext
            .MergeCells = False
        End With
        With Globals.ThisAddIn.Application.Selection.Interior
            .Pattern = oExcel.Constants.xlSolid
            .PatternColorIndex = oExcel.Constants.xlAutomatic
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With

        Dim GetRange As String
        Globals.ThisAddIn.Application.Cells.Select()
        ' Autofit runs after the indent, bold and number style, so the widths fit the final
        ' formatting.
        Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()


        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
        ' The search starts after the active cell A1, wraps around and matches any value
        ' containing "Assets" in any case. Column A must hold such a cell, because the result is
        ' selected directly.
        Globals.ThisAddIn.Application.Selection.Find(What:="Assets", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=oExcel.XlFindLookIn.xlValues _
        , LookAt:=oExcel.XlLookAt.xlPart, SearchOrder:=oExcel.XlSearchOrder.xlByRows, SearchDirection:=oExcel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()
        GetRange = Globals.ThisAddIn.Application.Selection.Address
        ' The code below uses this result as a row number: address "$A$15" must give "15" so that
        ' Rows("15:15") is selected.
        GetRange = REMOVENUMERIC(GetRange)
        Globals.ThisAddIn.Application.ActiveSheet.Rows(GetRange + ":" + GetRange + "").Select
        ' Inserting pushes the found row down, so in the example row 15 becomes blank and the
        ' match moves to row 16.
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=oExcel.XlDirection.xlDown)
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' Pasting A1 brings the header formatting, and the value is then overwritten with "Assets"
        ' to give a styled section heading.
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & GetRange & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Paste()
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Assets"

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

    End Sub

    Private Sub ReArrangeTables4Summary()

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        ' Deleting column B shifts column C left, so the remaining amount column becomes B and is
        ' renamed "Amount".
        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
        Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Amount"
        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
        Globals.ThisAddIn.Application.Selection.Style = "Comma"

        ' This is the same header styling as in ReArrangeTables, narrowed to the two remaining
        ' columns.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:B1").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = oExcel.Constants.xlCenter
            .VerticalAlignment = oExcel.Constants.xlCenter
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = oExcel.Constants.xlContext
            .MergeCells = False
        End With
        With Globals.ThisAddIn.Application.Selection.Interior
            .Pattern = oExcel.Constants.xlSolid
            .PatternColorIndex = oExcel.Constants.xlAutomatic
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With


        Dim GetRange As String
        Globals.ThisAddIn.Application.Cells.Select()
        Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()

        Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
        ' A1 is not reselected first here, so the search starts after whatever cell is active.
        ' Column A must contain "Assets" for Select to succeed, and the row insertion then repeats
        ' the ReArrangeTables steps.
        Globals.ThisAddIn.Application.Selection.Find(What:="Assets", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=oExcel.XlFindLookIn.xlValues _
        , LookAt:=oExcel.XlLookAt.xlPart, SearchOrder:=oExcel.XlSearchOrder.xlByRows, SearchDirection:=oExcel.XlSearchDirection.xlNext, MatchCase:=False _
        , SearchFormat:=False).Select()
        GetRange = Globals.ThisAddIn.Application.Selection.Address
        GetRange = REMOVENUMERIC(GetRange)
        Globals.ThisAddIn.Application.ActiveSheet.Rows(GetRange + ":" + GetRange + "").Select
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=oExcel.XlDirection.xlDown)
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A" & GetRange & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Paste()
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Assets"

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

    End Sub

End Class
