' Tidies the active Excel sheet. It strips CDate text from column A, calls the two harmonise
' helpers, and sets column alignment and number style. It then deletes rows whose column D is
' blank, sorts the data by column B then A, and deletes an XML file under pfFolderPath. Every step
' selects a range first and then acts on Selection, so each step depends on what the line before
' it selected. Most steps sit in empty Try/Catch blocks, so a step that fails is skipped silently
' and the later steps still run.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code2()
        ' Turning alerts off stops Excel showing a dialog when a Replace finds nothing to change;
        ' alerts are turned back on once the replaces are done.
        Globals.ThisAddIn.Application.DisplayAlerts = False

        If Chk_Narration2.Checked = False Then
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()


            ' This uses partial matching across column A. Together with the next replace, it turns
            ' cell text such as CDate('x') into x.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                                                                            LookAt:=XlLookAt.xlPart,
                                                                            SearchOrder:=XlSearchOrder.xlByRows,
                                                                            MatchCase:=False,
                                                                            SearchFormat:=False,
                                                                            ReplaceFormat:=False)


            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                                                                            LookAt:=XlLookAt.xlPart,
                                                                            SearchOrder:=XlSearchOrder.xlByRows,
                                                                            MatchCase:=False,
                                                                            SearchFormat:=False,
                                                                            ReplaceFormat:=False)
        ElseIf Chk_Narration2.Checked = True Then

            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()

            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="",
                                                                            LookAt:=XlLookAt.xlPart,
                                                                            SearchOrder:=XlSearchOrder.xlByRows,
                                                                            MatchCase:=False,
                                                                            SearchFormat:=False,
                                                                            ReplaceFormat:=False)


            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="",
                                                                            LookAt:=XlLookAt.xlPart,
                                                                            SearchOrder:=XlSearchOrder.xlByRows,
                                                                            MatchCase:=False,
                                                                            SearchFormat:=False,
                                                                            ReplaceFormat:=False)
            ' Only when Chk_Narration2 is checked, this also removes every remaining ")" anywhere
            ' in column A, not just the ones left over from the CDate wrappers.
            Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="",
                                                                            LookAt:=XlLookAt.xlPart,
                                                                            SearchOrder:=XlSearchOrder.xlByRows,
                                                                            MatchCase:=False,
                                                                            SearchFormat:=False,
                                                                            ReplaceFormat:=False)


        End If

        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Both helpers share one Try, so if HormoniseColName throws, HormoniseWorksheetName is
            ' not called and no error is reported.
            HormoniseColName()


            HormoniseWorksheetName()



        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Try
            ' Columns A and D to F end up right-aligned, and B, C and G left-aligned; each block
            ' selects a row-2 cell and widens the selection to whole columns before setting
            ' alignment.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            Globals.ThisAddIn.Application.Selection.entirecolumn.select
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try

        Try
            If Chk_Narration2.Checked = True Then
            Else
                ' Column H is deleted only when Chk_Narration2 is unchecked. Columns A to G keep
                ' their letters, so the later steps that refer to D, F and G are unaffected.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete

            End If


        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select
            ' This applies the workbook's built-in "Comma" cell style to all of columns F and G.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"

        Catch ex As Exception
        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.EntireRow.Select
            ' Setting row 1 left-aligned runs after the column alignments above, so the header row
            ' overrides the right alignment given to A and D to F.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception
        End Try


        Try
            ' Remove Blank Rows
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try


        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The sort object comes from the sheet named SheetFileName, but Application.Range keys
            ' resolve against the active sheet, so this assumes they are the same sheet.
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                .SortFields.Clear()
                ' Column B is the primary ascending key and column A the tie-breaker; Header set
                ' to xlYes keeps row 1 out of the sort.
                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=XlSortOn.xlSortOnValues,
                        Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues,
                            Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)

                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception

        End Try
        Try
            ' Any failure to delete this file, such as a missing folder or a locked file, is
            ' ignored.
            IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

        Catch ex As Exception

        End Try


    End Sub


End Class
