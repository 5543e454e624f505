' Adds "parent" and "primary group" lookup columns to the audit sheet named by
' GlobalVariable1.ActShtName, using the sheet named in Deleted_ShtName1 as the lookup table, then
' left-aligns the new columns. The routine works through the Excel selection: it selects the
' sheet, records its used row count in ActCnt, inserts two column pairs and writes headers and
' VLOOKUP formulas. It then fills those formulas down to row ActCnt and pastes them back as
' values. Deleted_ShtName1 and LedgersCnt must already hold the lookup sheet name and its last row
' before this is called.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub AddingParentAndPrimaryGroup()
        Try
            Globals.ThisAddIn.Application.Sheets(GlobalVariable1.ActShtName).Select()
            ' ActCnt is read before any column is inserted; inserting columns leaves the row count
            ' unchanged, and it later sets the last row of the fill.
            ActCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Select()
            ' Inserting twice at C pushes the original column C to E and leaves C and D blank, so
            ' each lookup pair sits right after its key column.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            ' After the first two inserts, the original column D sits at F; inserting two more
            ' here leaves F and G blank beside the key now in E.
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
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' From C, RC[-1] is column B. The lookup searches column A of rows 2 to LedgersCnt and
            ' returns column 2. The final 0 demands an exact match, so an unknown key yields #N/A.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
            ' From D, RC[-2] still points at column B, so C and D read the same key and return
            ' columns 2 and 3.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            ' F and G do the same lookups keyed on column E, the original column C.
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-1]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
            Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-2]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"
            'Filling in C & D values
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D2").Select()
            Try
                ' With ActCnt = 500 this fills C2:D500. Math.Max keeps the end row at least 2 for
                ' a header-only sheet, and the inner Try lets the value paste run even if the fill
                ' fails.
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2) & ""))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2:D" & Math.Max(ActCnt, 2) & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
            ' Pasting values over the formulas fixes the results, so they no longer change with
            ' the lookup sheet.
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            ' Ends copy mode, so the copied range is no longer marked.
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
            Try
                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2) & ""))
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Math.Max(ActCnt, 2) & "").Select()
            Globals.ThisAddIn.Application.Selection.Copy()
            Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            Globals.ThisAddIn.Application.CutCopyMode = False

            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
            ' Any failure above shows the message and leaves, so the formatting blocks are
            ' skipped.
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Exit Sub
        End Try

        ' Formatting runs only after the lookup steps above have completed.
        Try
            ''Formatting Columns
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:D").Select()

            ' Left-aligns the lookup results and clears wrap, indent, rotation and merging across
            ' the whole of columns C and D.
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
        Catch ex As Exception
        End Try
        ' This block has its own empty Catch, so a failure while formatting C:D does not stop F:G
        ' from being formatted.
        Try
            ''Formatting Columns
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
        Catch ex As Exception
        End Try
    End Sub


End Class
