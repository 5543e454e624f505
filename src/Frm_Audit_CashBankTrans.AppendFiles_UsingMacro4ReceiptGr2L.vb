' Builds one combined sheet from the sheets named in Ary_PaymentAndReceiptShtNames, then trims it
' down to the rows wanted. Each source sheet's block is pasted into column B of a new sheet
' inserted after the first listed sheet. The source sheet's name is written in column A at the
' start of its block and later filled down over the block's blank column-A cells. The addresses of
' those label cells are kept in Ary_SelectedCells so they can be highlighted. After formatting,
' column H is deleted, dashes are stripped from the new column H, and two AutoFilter passes on
' columns F and G delete rows before CheckRecordsAvailableOrNot runs. Every step works through
' Excel's selection and active sheet, so each one relies on the sheet the step before it left
' active.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub AppendFiles_UsingMacro4ReceiptGr2L()

        ' The first listed sheet must exist: it is where the new sheet is inserted after, and it
        ' is the only block copied together with its header row.
        Globals.ThisAddIn.Application.Sheets(Ary_PaymentAndReceiptShtNames(0).ToString).Select()
        Dim SheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name

        ' Cleared so that the highlight loop further down sees only the label cells written during
        ' this run.
        Ary_SelectedCells.Clear()

        ' Any error inside this block leaves the method at once, so the later filtering, the
        ' record check and the stored sheet name are all skipped.
        Try

            'Adding New Sheet to collect all Cash in hand Receipts
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(SheetName), Type.Missing, Type.Missing)

            Dim RsrcShName As String = "CashRctGr2Lakh"
            ' The new sheet is left active by Worksheets.Add, so setting ActiveSheet.name renames
            ' the new sheet to the name that ListOfSheetNames maps to this fixed key.
            Dim DesShName As String = ListOfSheetNames(RsrcShName)
            Globals.ThisAddIn.Application.ActiveSheet.name = DesShName

            Globals.ThisAddIn.Application.Range("A1").Select()

            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLedgerName"

            Dim n As Integer = 0
            Dim AryLedger As New ArrayList
            ' The first name gets a "$" that the loop strips off again; index 0 is skipped below
            ' because it is already in the list, so the order of the sheet names is kept.
            AryLedger.Add(String.Concat(SheetName, "$"))

            For n = 0 To Ary_PaymentAndReceiptShtNames.Count - 1
                If n = 0 Then Continue For
                AryLedger.Add(Ary_PaymentAndReceiptShtNames(n).ToString())
            Next

            Dim CorrenPayRct As String
            Dim RngAddr As String
            Dim Ary() As String
            Dim j As Integer = 0

            ' n holds the last used row on the destination sheet, and each block is pasted
            ' starting at row n+1.
            n = 0
            For j = 0 To AryLedger.Count - 1

                CorrenPayRct = AryLedger(j).ToString
                CorrenPayRct = CorrenPayRct.Replace("$", "")

                Globals.ThisAddIn.Application.Sheets(CorrenPayRct).Select()

                'Getting last cell address of PaymentOrReceipt-i Worksheet
                RngAddr = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Address

                ' A used-range address like "$A$1:$H$120" yields "H120" as the bottom-right cell.
                ' A single-cell used range has no ":", so its one cell is both corners.
                Ary = RngAddr.Split(":")
                If Ary.Length = 1 Then Ary = New String() {RngAddr, RngAddr}
                Ary(1) = Ary(1).Replace("$", "")

                ' The first block keeps its header in row 1. Later blocks start at row 2, and a
                ' sheet whose used range ends above row 2 is skipped entirely: no paste, no label,
                ' and n is left unchanged.
                If j = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat("A1:", Ary(1)) & "").Select()
                Else
                    If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Row + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count - 1 < 2 Then Continue For
                    Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat("A2:", Ary(1)) & "").Select()
                End If

                Globals.ThisAddIn.Application.Selection.Copy()

                Globals.ThisAddIn.Application.Sheets(DesShName).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat("B", n + 1) & "").Select()
                Globals.ThisAddIn.Application.ActiveSheet.Paste()
                Globals.ThisAddIn.Application.CutCopyMode = False

                ' For the first block, n is 0 and its header sits in row 1, so the label goes in
                ' A2, the first data row. Later blocks have no header, so the label goes on their
                ' first pasted row.
                If j = 0 Then
                    'Select Last row Cell address
                    Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat("A", n + 2) & "").Select()
                    Ary_SelectedCells.Add(String.Concat("A", n + 2) & "")
                Else
                    Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat("A", n + 1) & "").Select()
                    Ary_SelectedCells.Add(String.Concat("A", n + 1) & "")
                End If
                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = CorrenPayRct

                ' A1 is filled, so the used range starts at row 1 and its row count equals the
                ' last row. Example: first sheet $A$1:$H$10 pasted at B1 gives label A2 and n=10;
                ' a second sheet $A$1:$H$5 pastes A2:H5 at B11, gives label A11 and n=14.
                n = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.Sheets(CorrenPayRct).Select()
                    Globals.ThisAddIn.Application.Cells(1, 1).Select()
                Catch ex As Exception
                End Try

            Next

            Dim Col, s1 As String
            Dim ShtSt, ShtEnd, ShtCols As Integer

            Try
                Col = Nothing
                s1 = Nothing
                ShtSt = 1
                ' ShtEnd takes the final n, so the work on column A below reaches the last pasted
                ' row.
                ShtEnd = n
                ShtCols = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Col = "CorrLedgerName"
                s1 = Regex.Replace(Col, "[^A-Za-z0-9_]", "")

                Dim cell As Excel.Range

                With Globals.ThisAddIn.Application.Worksheets(DesShName).Select
                    cell = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(3, ShtSt), Globals.ThisAddIn.Application.Cells(ShtEnd, ShtSt))
                End With
                cell.Select()

                Dim NumFormat As String = Nothing

                ' ActiveCell is the first cell of the selection, A3, and its number format is
                ' reapplied to the filled-in cells later.
                NumFormat = Globals.ThisAddIn.Application.ActiveCell.NumberFormat

                Dim value As String = Nothing

                Try
                    ' Cells whose value reads as empty, whether Nothing or an empty string, are
                    ' cleared so that SpecialCells will treat them as true blanks.
                    For Each cl As Excel.Range In cell
                        value = cl.Value

                        If value = "" Then cl.Clear()
                    Next
                Catch ex As Exception
                End Try

                Dim LastCellCnt As Integer = 1

                cell.Select()
                Try
                    ' Finds the first empty row at or below row 3. An address such as "$A$7"
                    ' splits on "$" into "", "A" and "7", so index 2 is the row, 7. If no cell is
                    ' empty, LastCellCnt stays at 1.
                    For Each cl As Excel.Range In cell
                        value = cl.Value
                        If value = "" Then
                            LastCellCnt = Split(cl.Address, "$")(2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try

                Dim SelRange As Excel.Range

                With Globals.ThisAddIn.Application.Worksheets(DesShName).Select
                    SelRange = Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Cells(LastCellCnt, ShtSt), Globals.ThisAddIn.Application.Cells(ShtEnd, ShtSt))
                End With

                SelRange.Select()

                Try
                    ' SpecialCells raises an error when the range has no blanks; the Catch
                    ' swallows it, and column A is then left unfilled.
                    Globals.ThisAddIn.Application.Selection.SpecialCells(Excel.XlCellType.xlCellTypeBlanks).Select()
                    Globals.ThisAddIn.Application.Selection.ClearContents()

                    ' One relative formula written into every blank makes each blank copy the cell
                    ' above it. Within a run of blanks, each reads the cell just filled above, so
                    ' a label carries down until the next label.
                    Globals.ThisAddIn.Application.Selection.FormulaR1C1 = "=R[-1]C"

                    With SelRange
                        ' Reassigning Value replaces the formulas with their results, so the
                        ' labels stay fixed when rows are deleted later.
                        .Value = .Value
                    End With
                    Globals.ThisAddIn.Application.Selection.NumberFormat = NumFormat

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                Catch ex As Exception
                End Try

            Catch ex As Exception

            End Try

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select
                Globals.ThisAddIn.Application.Selection.Copy

                ' n here is the last pasted row, so every row of column A below the header takes
                ' B2's formatting.
                Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat("A2:A", n) & "").Select()
                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats,
                                                                     Operation:=Excel.Constants.xlNone,
                                                                     SkipBlanks:=False,
                                                                     Transpose:=False)
                Globals.ThisAddIn.Application.CutCopyMode = False
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
            Globals.ThisAddIn.Application.Selection.Copy

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteFormats,
                                                                 Operation:=Excel.Constants.xlNone,
                                                                 SkipBlanks:=False,
                                                                 Transpose:=False)
            Try
                ' Each recorded label cell is given a tinted theme fill so the start of each
                ' source block stands out.
                For v As Integer = 0 To Ary_SelectedCells.Count - 1
                    Dim SelectedCellAddr As String = Ary_SelectedCells(v).ToString
                    Globals.ThisAddIn.Application.ActiveSheet.Range(SelectedCellAddr & "").Select()

                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlBoth
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .ThemeColor = Excel.XlThemeColor.xlThemeColorAccent1
                        .TintAndShade = 0.599993896298105
                        .PatternTintAndShade = 0
                    End With
                Next
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.Cells.Select()
            Globals.ThisAddIn.Application.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select

        Catch ex As Exception
            Exit Sub
        End Try

        Try
            ' The used-range row count equals the last row here, because the sheet's data starts
            ' at A1.
            Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2:A" & lastRow & "").Select()

            With Globals.ThisAddIn.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlLeft
                .VerticalAlignment = Excel.Constants.xlTop
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' AutoFilter on A1 turns filtering on for the block of data around that cell.
            Globals.ThisAddIn.Application.Selection.AutoFilter

        Catch ex As Exception
        End Try

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Delete()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("H:H").Select()

            Globals.ThisAddIn.Application.Selection.Replace(What:="-", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                                        SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception
        End Try

        Try
            Dim Rws As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Rws & "").Select()
            ' Field 6 of A:H is column F, and "<>" shows rows whose F cell is not blank. Deleting
            ' the selected rows while the filter is on removes only the shown rows, so rows with a
            ' blank F remain.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & Rws & "").AutoFilter(Field:=6, Criteria1:="<>", Operator:=Excel.XlAutoFilterOperator.xlAnd)

            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' ShowAllData clears the filter so the next pass sees every row. Rws is counted again
            ' because rows were removed.
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

            Rws = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & Rws & "").Select()
            ' Field 7 is column G. Rows whose value there is under 200000 are shown and deleted,
            ' so rows that don't match that criterion are kept.
            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$H$" & Rws & "").AutoFilter(Field:=7, Criteria1:="<200000", Operator:=Excel.XlAutoFilterOperator.xlAnd)

            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

        Catch ex As Exception
        End Try

        Try
            ' Any error from the record check is ignored, so the sheet name is stored regardless.
            CheckRecordsAvailableOrNot()
        Catch ex As Exception
        End Try

        ' Stores the name of the sheet that is active after the check, which is the combined sheet
        ' unless the check changed the active sheet.
        CashInHandPymtRctShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

    End Sub

End Class
