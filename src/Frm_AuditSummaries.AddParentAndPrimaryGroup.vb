' Adds looked-up Parent and PrimaryGroup columns to the active Excel worksheet, and removes empty
' rows and data-less columns from it. AddParentAndPrimaryGroup matches each row's column B value
' against a lookup sheet and writes the results into columns G and H as plain values. It then
' formats the sheet and clears unmatched results. Every routine works through the active sheet and
' the current selection, so it changes whichever sheet is active when called. Deleted_ShtName1 and
' LedgersCnt must already name the lookup sheet and its last row.
Option Compare Text

Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.Vbe.Interop
Imports ADODB
Imports Microsoft.VisualBasic.ApplicationServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports T_CAAT.Cls_Sampling
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Reflection.Emit
Imports Mixpanel
Imports System.Configuration.ApiHelper
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' ''''''' To Add Parent and Primary Group Columns ''''''''
    Private Sub AddParentAndPrimaryGroup()
        Dim LastRow As Integer
        ' UsedRange row count equals the last row only when the used range starts at row 1.
        LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
        ' From column G, RC[-5] is column B of the same row. The lookup table is rows 2 to
        ' LedgersCnt, columns A to C of the named sheet, and index 2 returns its second column
        ' with an exact match.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("H2").Select
        ' From column H, RC[-6] is also column B, so both lookups use the same key and this one
        ' returns the table's third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H2").Select
        ' Relative references adjust per row, so row 7 gets RC[-5] pointing at B7.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & LastRow))
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:H" & LastRow).Select
        ' Copying and pasting values replaces the formulas with their results, so the columns no
        ' longer depend on the lookup sheet.
        Globals.ThisAddIn.Application.Selection.Copy
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        ' Clears the copy marquee left by the paste.
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlLeft
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = False
        End With
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        ' Extends from A1 to the last contiguous non-blank header; a blank header cell stops the
        ' selection early.
        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
            .Select
        End With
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
        Try
            ' DisplayAlerts stays False after this routine returns.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select
            ' Rows with no match in the lookup table hold #N/A. Cells whose whole content is #N/A
            ' are emptied, and any error in this block is ignored.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
    End Sub
    Private Sub EmpRow()
        Try
            Dim i As Long
            Dim LastRow As Long
            ' Adding the used range's first row to its row count gives the true last row even when
            ' the top rows are unused.
            LastRow = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            ' Works bottom-up so a deletion never shifts an unchecked row. Top-down, deleting
            ' blank row 3 would move blank row 4 up into 3 and skip it.
            For i = LastRow To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                End If
            Next

            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' EndPrb runs on both the success and failure paths.
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            GlobalVariable1.EndPrb()
        End Try
    End Sub
    Private Sub EmpCol()
        Try
            Dim i As Long
            Dim LastCol As Long
            ' Treats the column count as the last column, which holds only if the used range
            ' starts at column A.
            LastCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' Right-to-left for the same reason as row deletion: removing a column shifts only
            ' columns already checked.
            For i = LastCol To 1 Step -1
                ' A count of 1 with a non-empty row 1 means the header is the column's only value,
                ' so header-only columns are deleted. A column whose single value sits below an
                ' empty header is kept.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
