' Cleans up and formats the active Excel worksheet after voucher data has been written to it.
' Column A loses its date-wrapper text, two helper methods tidy names, and an autofilter is added.
' Columns are then aligned and styled, column H is dropped unless the narration option is checked,
' and rows with a blank in column D are deleted. The sheet is sorted by column B then A, and a
' temporary XML file is removed. Most steps act through Excel's Selection and the active sheet,
' and each later step has its own Try with an empty Catch, so a failing step is skipped and the
' rest still run.
Imports System
Imports System.Data
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing.Color
Imports System.Threading.Thread
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Configuration
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code4()
        ' Alerts are off only for the Replace calls below and are turned back on before the
        ' formatting steps.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If Chk_Narration2.Checked = False Then

            'excel code to remove '
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Partial-match replaces strip the leading "CDate('" and the trailing "')" text, so a
            ' cell holding CDate('x') is left holding just x.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        ElseIf Chk_Narration2.Checked = True Then 'New enhancement  for Narration
            'excel code to remove '
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            ' With narration checked, every remaining ")" in column A is also removed, not only
            ' the one closing a date wrapper.
            Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        ' Both helpers share one Try, so if the first throws, the second never runs.
        Try
            'Excel code for removing '
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception

        End Try

        Try
            ''''
            ' Setting Auto filter 
            ''''
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


        '''''''''''''
        'Monetary Columns  Should be Right Aligned
        '''''''''''''

        Try
            ' Selecting a row-2 cell and widening it to EntireColumn styles whole columns: A
            ' right, B:C left, D:G right.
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
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try


        '' Code for Vrg and Vno
        Try
            ' Column H is kept only when narration is checked; deleting it shifts any later
            ' columns one place left, which does not affect the F:G styling that follows.
            If Chk_Narration2.Checked = True Then

            Else
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
            End If
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try

        ' Runs after the column alignment, so header row 1 ends up left-aligned even in the
        ' right-aligned columns.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try
        Try
            ' SpecialCells throws when column D has no blank cells, and the empty Catch absorbs
            ' that; otherwise every row with a blank D cell is deleted.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            'Performance Modification
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()

            ' The sort fields are applied in the order they are added, so B is the primary key and
            ' A breaks ties. The key ranges come from the active sheet, so it must be the sheet
            ' named by SheetFileName.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                ' Sorting the whole grid with Header set to yes keeps row 1 fixed while every data
                ' row moves as a unit.
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception

        End Try
        'Deleting the temporary File
        Try
            ' The existence check avoids an exception when the temporary file is already gone.
            If (System.IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")) Then
                System.IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
