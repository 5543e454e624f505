' Cleans up and formats the active Excel worksheet of a ledger voucher export through the add-in's
' Application object. It strips text from column A, harmonises names, sets column alignment and
' number style, deletes rows that are blank in column D, sorts by column B then A, and removes a
' temporary XML file. Most steps select a range and then act on Selection, so each step relies on
' the selection made just before it. Each block has its own Try with an empty Catch, so a failure
' in one step is ignored and the later steps still run. Chk_Narration2 decides whether an extra
' replace pass runs and whether column H is kept.
Imports System.IO

Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub Optimise_Code16()
        ' Excel prompts are turned off only for the replace passes and switched back on right
        ' after them.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        If Not Chk_Narration2.Checked Then
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            ' xlPart removes the text wherever it appears inside a cell. The following "')" pass
            ' removes the closing part, so CDate('x') is left as x.
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        ElseIf Chk_Narration2.Checked Then
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").Select()
            Globals.ThisAddIn.Application.Selection.Replace(What:="CDate('", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.Selection.Replace(What:="')", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            ' With narration kept, this third pass removes every remaining ")" anywhere in column
            ' A, not only ones left from the CDate wrapper.
            Globals.ThisAddIn.Application.Selection.Replace(What:=")", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        End If
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Errors from either call are swallowed, and formatting continues regardless.
            Call GlobalVariable1.HormoniseColName()
            Call GlobalVariable1.HormoniseWorksheetName()
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.Range("A1").Select()
            ' AutoFilter with no arguments toggles. If a filter is already on for this range, the
            ' call turns it off.
            Globals.ThisAddIn.Application.Selection.AutoFilter()
        Catch ex As Exception

        End Try
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Try

            ' The alignments are: A right, B:C left, D:F right, G left. Each is applied by
            ' selecting a row-2 cell and widening it to the entire column.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

            Globals.ThisAddIn.Application.ActiveSheet.Range("B2:C2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft

            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try
            If Chk_Narration2.Checked Then
            Else
                ' Column H is deleted only when Chk_Narration2 is unchecked. Any columns after H
                ' shift left.
                Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").EntireColumn.Delete()
            End If

        Catch ex As Exception
        End Try


        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").EntireColumn.Select()
            ' Comma style applies to the columns at F:G after any deletion of H.
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception
        End Try


        Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.EntireRow.Select()
            ' This runs after the column alignments, so the header row ends up left-aligned in
            ' every column.
            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception
        End Try

        Try
            ' SpecialCells raises an error when column D has no blank cells in the used range. The
            ' empty Catch absorbs it, and no rows are deleted.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("D").SpecialCells(XlCellType.xlCellTypeBlanks).EntireRow.Delete()
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
        Catch ex As Exception

        End Try

        Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' SheetFileName must name a worksheet in the active workbook, or the sort is skipped.
            ' Rows are ordered by B, with ties ordered by A, and row 1 is kept as a header.
            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(SheetFileName).Sort
                .SortFields.Clear()
                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("B2:B1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                .SortFields.Add(Key:=Globals.ThisAddIn.Application.Range("A2:A1048576"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                .SetRange(Globals.ThisAddIn.Application.Range("A1:XFD1048576"))
                .Header = XlYesNoGuess.xlYes
                .MatchCase = False
                .Orientation = Constants.xlBoth
                .SortMethod = XlSortMethod.xlPinYin
                .Apply()
            End With
        Catch ex As Exception
        End Try
        'Delete Temp File .XML Files
        Try
            ' The file is deleted only if it exists. Any I/O error is ignored.
            If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Shows the tip form modally, so this form waits until it closes.
    ''' </summary>
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim A As New Frm_TCAAT_TipOftheDay
        A.ShowDialog()
    End Sub

    ''' <summary>
    ''' Checks header cells in columns 1 through 8 for the exact text "Narration". In each matching
    ''' column, xlWhole clears only cells whose entire content is "-", leaving dashes inside longer
    ''' text untouched.
    ''' </summary>
    Private Sub Narration_Format()
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            For j As Integer = 1 To 8
                Dim cell As String = Nothing
                cell = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value
                If cell = "Narration" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Range("A1").Select()
                End If
            Next
            Globals.ThisAddIn.Application.Range("A1").Select()
        Catch ex As Exception

        End Try

    End Sub

End Class
