' Cleans up and formats the active Excel worksheet after a ledger voucher export. It first strips
' the literal wrappers CDate(' and ') from column A, then normalises column and sheet names and
' applies a filter, alignment and number formats. It then removes rows left blank in column D,
' sorts the data, and deletes a temporary XML file. Most steps run inside their own Try with an
' empty Catch, so a failing step is skipped and the rest still run. Many steps act on Selection,
' so each depends on the active sheet and on the line before it. Chk_Narration2 decides whether
' column A loses extra ")" characters and whether column H is kept.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Management
Imports System.Xml
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Xml.XPath
Imports System.Data.OleDb
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code14()
        ' Excel prompts are turned off while the replacements run and are turned back on right
        ' after them.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Unchecked: only the wrapper pieces are removed, so a cell holding CDate('x') becomes x.
        If Chk_Narration2.Checked = False Then
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ElseIf Chk_Narration2.Checked = True Then
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' xlPart matches substrings, so each Replace acts on every occurrence inside every
            ' cell of column A.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            ' Checked: every remaining ")" is also removed. This must come after the "')"
            ' replacement, or a stray quote would be left behind.
            Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' Errors from either routine are ignored and the formatting continues.
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()

        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Try

            ' Alignment by column: A is right-aligned, B to C left, D to F right and G left. Each
            ' row-2 selection is widened to the whole column, so the header cells change too.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try
        Try

            ' Column H is kept only when the box is checked. Deleting it shifts any later columns
            ' left.
            If Chk_Narration2.Checked = True Then

            Else
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
            End If

        Catch ex As Exception
        End Try
        Try
            ' Applies the workbook's "Comma" style to every cell in columns F and G.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()
            ' Left-aligns the whole header row, overriding the column alignments set above for row
            ' 1.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try
        Try
        Catch ex As Exception
        End Try
        Try
            ' SpecialCells raises an error when column D has no blank cells, and the Catch absorbs
            ' it. Otherwise every row with a blank D inside the used range is deleted.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' The sort fields are cleared so that only the two keys added below apply: column B
            ' ascending first, then column A ascending to break ties.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                ' Header is set to xlYes, so row 1 stays at the top and is not sorted with the
                ' data.
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With

        Catch ex As Exception
        End Try

        Try
            ' The temporary file is removed only if it exists, and any error from the delete is
            ' ignored.
            If System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch Ex As Exception
        End Try
    End Sub
End Class
