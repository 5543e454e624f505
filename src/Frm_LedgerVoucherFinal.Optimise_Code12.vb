' Cleans and formats the active worksheet of a ledger voucher export, then sorts it and deletes a
' leftover XML file. Work runs in one fixed sequence through the Excel selection: strip date
' wrappers in column A, normalise names, set the filter, alignment and number style, drop rows
' with a blank column D, and sort by B then A. Chk_Narration2 controls whether column H is kept
' and how much column A is stripped. Most steps sit in their own empty Try blocks, so a failing
' step is skipped and the rest still run.
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code12()

        ' Alerts are off only around the Replace calls, so Excel shows no prompt when a search
        ' text is not found in column A.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        If Chk_Narration2.Checked = False Then

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select

            ' Partial-match replaces remove the CDate(' prefix and the ') suffix, leaving only the
            ' date text in each cell.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                                         LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                         MatchCase:=False, SearchFormat:=False,
                                         ReplaceFormat:=False)

            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                                         LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                         MatchCase:=False, SearchFormat:=False,
                                         ReplaceFormat:=False)
        ElseIf Chk_Narration2.Checked = True Then
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select

            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                                                    LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                                    MatchCase:=False, SearchFormat:=False,
                                                    ReplaceFormat:=False)

            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                                                    LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                                    MatchCase:=False, SearchFormat:=False,
                                                    ReplaceFormat:=False)

            ' When narration is kept, any remaining ")" is also removed from column A, including
            ' one inside ordinary text.
            Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="",
                                                    LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows,
                                                    MatchCase:=False, SearchFormat:=False,
                                                    ReplaceFormat:=False)
        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Both calls share one Try, so if the column step throws, the worksheet step is
            ' skipped.
            HormoniseColName()

            HormoniseWorksheetName()
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments toggles the filter on the region around A1, so it turns
            ' off a filter that is already there.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


        Try
            ' Alignment is set per whole column: A right, B to C left, D to F right, G left.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        Try
            If Chk_Narration2.Checked = True Then
            Else
                ' Column H is deleted only when narration is not wanted. Nothing left of H moves,
                ' so the F:G and D references below still hit the same data.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete
            End If
        Catch ex As Exception

        End Try

        ''Balance conf
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
            ' Comma style is applied to F:G after the possible deletion of H.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The header row is left-aligned after the column alignments, so it overrides them for
            ' row 1 only.
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        Try
            ' Every row with an empty D cell is removed. If D has no blanks, SpecialCells throws,
            ' the Catch swallows it, and no rows are deleted.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        ''Code end

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' Old sort keys are cleared first, or they would be added to and take priority over
            ' the new ones. B is the first key and A breaks ties. The key ranges use the active
            ' sheet, so SheetFileName must name that sheet. An unknown name throws and the sort is
            ' skipped.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Clear()
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=XlSortOn.xlSortOnValues,
                                  Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues,
                                  Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort

                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                ' Header = xlYes keeps row 1 fixed at the top.
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Excel.Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception

        End Try

        ''End
        Try
            ' The file is deleted only if it exists. Any I/O error is swallowed.
            If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
