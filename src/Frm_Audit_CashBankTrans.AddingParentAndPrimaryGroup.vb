' Adds parent and primary-group columns to the sheet named by ActShtName, for the ledger names
' held in its columns B and C, looking both values up from the sheet named by Deleted_ShtName1.
' The steps run in order: insert two empty column pairs, write the headers, put one VLOOKUP
' formula per new column in row 2, fill it down to ActCnt and paste the results back as values.
' The form fields ActShtName, Deleted_ShtName1 and LedgersCnt must already be set, and ActCnt is
' overwritten here. If the main block fails, a message is shown and the formatting blocks are
' skipped.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub AddingParentAndPrimaryGroup()
        Try


            Globals.ThisAddIn.Application.Sheets("" & ActShtName & "").Select
            ' ActCnt is taken before any insertion, so it is the used-range row count of the
            ' untouched sheet. It equals the last data row only when the used range starts at row
            ' 1.
            ActCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select
            ' Inserting twice at C pushes the original column C to E, leaving C:D empty for the
            ' two lookups on column B.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            ' After the first pair of inserts, the original column D sits in F. Two more inserts
            ' here give an empty F:G next to column E, which holds the original column C.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_Parent"

            Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_PrimaryGroup"

            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_Parent"

            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_PrimaryGroup"

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select
            ' RC[-1] from C is column B of the same row. The table runs from row 2 to row
            ' LedgersCnt in columns 1 to 4, for example R2C1:R50C4 when LedgersCnt is 50. Index 2
            ' returns the table's second column, and the final 0 requires an exact match, so an
            ' unknown name yields #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & "" & Deleted_ShtName1 & "" & "!R2C1:R" & "" & LedgersCnt & "C4,2,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
            ' RC[-2] from D also points at column B, so both lookups share the key, and index 3
            ' takes the third table column.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & "" & Deleted_ShtName1 & "" & "!R2C1:R" & "" & LedgersCnt & "C4,3,0)"


            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            ' From F, RC[-1] is column E, so this pair keys on the original column C.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & "" & Deleted_ShtName1 & "" & "!R2C1:R" & "" & LedgersCnt & "C4,2,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & "" & Deleted_ShtName1 & "" & "!R2C1:R" & "" & LedgersCnt & "C4,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select
            Try
                ' Math.Max keeps the fill target at row 2 or below even when ActCnt is 1. Any
                ' AutoFill error is swallowed so the value paste below still runs.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2) & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2) & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select
            ' Pasting values over the formulas fixes the looked-up results, so later changes to
            ' the lookup sheet no longer alter them.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, _
                    Transpose:=False)
            ' This clears the copy mode left by the Copy call before the next selection.
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2) & ""))
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2) & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, _
                    Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception
            ' Columns already inserted stay on the sheet, and Exit Sub leaves the new columns
            ' unformatted.
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Exit Sub

        End Try
        ' Formatting runs only after the lookup steps above have completed.
        Try
            ' Each formatting block has its own empty handler, so a failure on C:D does not stop
            ' F:G from being formatted.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception

        End Try
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception

        End Try
    End Sub
End Class
