' Cleans up and formats the active Excel worksheet for the ledger voucher report. It removes
' wrapper text from column A, renames columns and the sheet, adds an AutoFilter, and sets column
' alignment and number style. It then drops rows whose column D is blank, sorts by column B and
' then column A, and deletes a temporary XML file. Each step after the text replacement sits in
' its own Try block with an empty Catch, so a failing step is skipped silently and the remaining
' steps still run. Most steps act on the current selection, so each depends on the Select call
' just before it.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form


    Private Sub Optimise_Code10()
        ' Excel prompts are switched off only for the replacements in column A and switched back
        ' on straight after them.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If Chk_Narration2.Checked = False Then

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' Partial matching removes the literal text CDate(' anywhere inside a cell, and the
            ' next call removes the closing '), so a cell holding CDate('x') ends up holding just
            ' x.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                            , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                            , SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                            , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                            , SearchFormat:=False, ReplaceFormat:=False)

        ElseIf Chk_Narration2.Checked = True Then

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                            , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                            , SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                            , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                            , SearchFormat:=False, ReplaceFormat:=False)
            ' With the narration option checked, a third pass also strips every remaining ) in
            ' column A, including any that were not part of the CDate wrapper.
            Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="", LookAt:=Excel.XlLookAt.xlPart _
                                            , SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False _
                                            , SearchFormat:=False, ReplaceFormat:=False)


        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' If the first renaming call throws, the second is skipped, and the error is
            ' discarded.
            Call HormoniseColName()
            Call HormoniseWorksheetName()
        Catch ex As Exception

        End Try
        Try


            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter on the region around A1, so running
            ' this on a sheet that already has a filter switches it off.
            Globals.ThisAddIn.Application.Selection.AutoFilter
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try


            ' Each Select of a row-2 cell, followed by EntireColumn, gives these alignments: A
            ' right, B and C left, D to F right, G left. The header row is reset to left alignment
            ' further down.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try


        Try
            If Chk_Narration2.Checked = True Then
                ' When narration is checked, the GoTo skips the delete and column H is kept;
                ' otherwise H is removed before the Comma style is applied to F and G.
                GoTo HdrChk2
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
        Catch ex As Exception

        End Try
HdrChk2:

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select

            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try

        Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Catch ex As Exception

        End Try

        Try

        Catch ex As Exception

        End Try

        Try


            ' Every row with an empty cell in column D is deleted. If column D has no blank cells,
            ' SpecialCells raises an error, the Catch absorbs it, and nothing is deleted.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(Excel.XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


        Catch ex As Exception

        End Try


        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            ' Old sort fields are cleared first so that keys from earlier sorts do not pile up.
            ' Column B is the primary key and column A the secondary, both ascending, and row 1 is
            ' treated as the header. The key and range addresses are resolved on the active sheet.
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
            ' The temporary test_Db.XML under pfFolderPath is deleted if it exists, and a failed
            ' delete is ignored.
            If (System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")) = True Then

                System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try



    End Sub

End Class
