' Adds four lookup columns to the active report sheet, fills them by exact-match VLOOKUP against a
' second sheet, then freezes the results as plain values. Column insertion must happen before
' headers and formulas, because every later address assumes the shifted layout. ActShtName,
' Deleted_ShtName1 and LedgersCnt must already hold the report sheet, the lookup sheet and the
' lookup table's last row. ActCnt is recomputed here and sets how far the formulas are filled. Any
' failure before formatting shows a message and skips formatting entirely.
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_Compliances
    Inherits Form

    Private Sub AddingParentAndPrimaryGroup()
        Try
            Globals.ThisAddIn.Application.Sheets(ActShtName).Select()
            ' UsedRange.Rows.Count is taken as the last data row, which assumes the used range
            ' starts at row 1; 50 used rows means formulas are filled through row 50.
            ActCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            'Inserting Parent and Primary group column
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
            ' Inserting twice at C pushes the old column C to E while B stays put, so new C and D
            ' sit beside B.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            ' After the first insertion the old column D is at F; two inserts here move it to H,
            ' leaving F and G empty beside E.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:F").Select()
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LN_PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_Parent"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "CorrLN_PrimaryGroup"
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            'LN_Parent
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' Looks up column B in columns A to D of the lookup sheet and returns its second
            ' column; with LedgersCnt = 120 the table is R2C1:R120C4. The match type 0 means exact
            ' matching, so a missing key yields #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
            'LN_PrimaryGroup
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
            ' Same key in column B and the same table, but the third column is returned.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"
            'CorrLN_Parent
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            ' F and G key on column E, which holds the former column C, using the same table and
            ' returned columns as C and D.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
            'CorrLN_PrimaryGroup
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"

            'Autofilling Parent And Primary Groups
            'LN_Parent & LN_PrimaryGroup
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()
            ' A failed fill is ignored, so the copy and value paste below still run on whatever
            ' rows hold formulas.
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & ActCnt & ""))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & ActCnt & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' Pasting values over the same range replaces the formulas with their results. This
            ' keeps the data valid after the lookup sheet changes or is removed; #N/A results stay
            ' as error values.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False


            'CorrLN_Parent & CorrLN_PrimaryGroup
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & ActCnt & ""))
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & ActCnt & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

        Catch ex As Exception
            ' Exit Sub skips both formatting blocks, leaving any columns already inserted and
            ' filled in place.
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        ' Formatting runs only after the lookup steps above have completed.
        Try
            'Formatting Parent and Primary Group Column
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()
            ' Left-aligns the two new columns and clears wrap, indent, rotation, shrink and merge.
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch
        End Try
        ' Each formatting block has its own empty Catch, so a failure formatting C:D does not stop
        ' F:G from being formatted.
        Try
            'Formatting CorrLN_Parent and CorrLN_PrimaryGroup Column
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch
        End Try
    End Sub
End Class
