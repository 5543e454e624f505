' Cleans up and formats the active Excel sheet of a ledger voucher listing, with the checked state
' of Chk_Narration2 deciding how column A is cleaned and whether column H is kept. Column A first
' loses its CDate(' and ') wrapper text. HormoniseColName and HormoniseWorksheetName are then
' called, and a fixed order of formatting steps follows: filter, alignment, the optional column H
' delete, number style, removal of blank rows and a two-key sort. Each later step sits in its own
' Try with an empty Catch, so one failed step does not stop the ones after it. The method ends by
' deleting a leftover test_Db.XML file under pfFolderPath.
Imports System.IO
Imports System.Net.Http
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Tools.Excel

Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools

Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Imports iTextSharp.text
Imports iTextSharp.text.pdf

Imports Microsoft.Office.Interop
Imports System.Xml
Imports WINCER_Tab
Imports Microsoft.Win32.TaskScheduler
Imports System.Management
Imports System.Net.NetworkInformation
Imports Microsoft.VisualBasic.FileIO
Imports System.ServiceProcess

Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Data.ConnectionUI
Imports System.Data.DataSetExtensions
Imports WINCER_PF
Imports System.Windows.Forms.DataVisualization
Imports WinEXWrapper
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code6()
        ' Excel prompts are switched off while the Replace calls run, so none of them can stop and
        ' wait for the user; they are switched back on once the replacements are done.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Both branches select column A and replace on the selection with partial matching, so a
        ' cell holding "CDate('x')" becomes "x" once the two replacements have run.
        If Me.Chk_Narration2.Checked = False Then
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
        ElseIf Me.Chk_Narration2.Checked = True Then
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
            ' In narration mode only, every ")" still left anywhere in column A's cells is also
            ' removed, not just one at the end of the text.
            Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder _
                :=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True

        ' An exception from either call is swallowed, so the formatting below still runs on the
        ' sheet as it stands.
        Try
            HormoniseColName()
            HormoniseWorksheetName()
        Catch ex As Exception
        End Try

        Try
            ' Calling AutoFilter with no arguments on the selection toggles filter arrows on the
            ' data region around A1.
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Try
            ' Column alignment is set here: A is right, B:C is left, D:F is right and G is left.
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
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try
            ' Column H is kept only when narration is checked; otherwise it is deleted, and any
            ' columns to its right shift left.
            If Me.Chk_Narration2.Checked = True Then
            Else
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
            End If
        Catch ex As Exception
        End Try


        Try
            ' The built-in Comma number style is applied to the whole of columns F and G.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try

        Try
            ' Row 1 is left-aligned after the column alignment, so the header cells in A and D:F
            ' override their right alignment.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try

        Catch ex As Exception
        End Try

        Try
            ' Every row whose column D cell is blank within the used range is removed.
            ' SpecialCells raises an error when there are no blank cells, and the empty Catch
            ' turns that case into a no-op.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' Earlier sort fields are cleared, then rows are sorted by column B and ties are
            ' broken by column A, with row 1 kept as a header. The key ranges are taken from the
            ' active sheet, so this expects the sheet named SheetFileName to be the active one.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = Excel.XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = Excel.XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
        End Try

        Try
            ' The file is deleted only if it exists, and any error raised by the delete is
            ' swallowed.
            If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception
        End Try
    End Sub


End Class
