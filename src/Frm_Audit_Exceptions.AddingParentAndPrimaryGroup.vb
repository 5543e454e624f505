' Adds four lookup columns to the sheet named by ActShtName, filling them from the ledger sheet
' named by Deleted_ShtName1 and then left-aligning them. It reads the form fields ActShtName,
' Deleted_ShtName1 and LedgersCnt, so these must be set before the call, and it writes ActCnt. The
' steps run in order: insert the columns, write headers and row-2 formulas, fill them down to
' ActCnt, then replace the formulas with their values.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub AddingParentAndPrimaryGroup()
        Try

            '--- Making Sheet Active ----

            Globals.ThisAddIn.Application.Sheets(ActShtName).Select

            ' The count includes the header row, so data rows are 2 to ActCnt. Inserting columns
            ' does not change this count, so it can be taken before the inserts.
            ActCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

            '-----Adding Parent and Primary Group Coulmn---

            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select
            ' The two inserts at C push the original column C over to E. This leaves C and D empty
            ' for lookups keyed on column B.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select
            ' After the first inserts, the original column D sits at F. Two more inserts move it
            ' to H and open F and G for lookups keyed on column E.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

            'Adding Header Names Of Parent And Primary Group ---->

            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_Parent"

            Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_PrimaryGroup"

            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_Parent"

            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_PrimaryGroup"

            '---- Adding Formulas of Parent and Primary Grp. ---

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select
            ' For example, with LedgersCnt = 50 the table is A2:D50 on the ledger sheet. RC[-1]
            ' from C2 is B2, and the formula returns the table's second column. The final 0 asks
            ' for an exact match, so a key missing from column A yields #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," + Deleted_ShtName1 + "!R2C1:R" & LedgersCnt & "C4,2,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
            ' RC[-2] from D is still column B, so C and D share the same key. Index 3 returns the
            ' table's third column.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," + Deleted_ShtName1 + "!R2C1:R" & LedgersCnt & "C4,3,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            ' F and G repeat the C/D pair, but keyed on column E (the original column C) instead
            ' of B.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," + Deleted_ShtName1 + "!R2C1:R" & LedgersCnt & "C4,2,0)"

            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," + Deleted_ShtName1 + "!R2C1:R" & LedgersCnt & "C4,3,0)"


            '--Copy the BOTH cells and make them Value

            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select

            Try
                ' With ActCnt of 2 or less, AutoFill has no rows to fill and raises (a header-only
                ' sheet must not be filled upward over its header). The empty Catch lets the
                ' value paste still run.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2)))
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2) & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select
            ' Pasting values onto the same range replaces the formulas with their results. The
            ' columns then no longer depend on the ledger sheet or on LedgersCnt.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone,
                                 SkipBlanks:=False, Transpose:=False)

            ' Clearing the copy mode ends the copy marquee before the F:G range is copied.
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select

            Try
                ' Like the C:D fill, a failure here is ignored so that the value paste below still
                ' runs.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2)))
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2) & "").Select
            Globals.ThisAddIn.Application.Selection.Copy
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone,
                                 SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Catch ex As Exception
            ' Any failure in the steps above shows its message and leaves the method. The
            ' alignment blocks below are then skipped.
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Exit Sub
        End Try


        'Text aligning of LN_Parnt & LN_PrmGrp

        Try
            ' Runs only after the lookup steps above have completed.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select
            ' These settings left-align the whole C and D columns, header included, and switch off
            ' wrapping, rotation, indent, shrink-to-fit and merging. A failure here is swallowed.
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
            ' F:G gets the same formatting in its own Try, so a failure on C:D does not stop it.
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
