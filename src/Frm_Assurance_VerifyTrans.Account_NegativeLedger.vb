' Adds looked-up group columns and a net balance to the sheet named by Act_ShtName, then sorts the
' rows by that balance, largest first, so negative balances gather at the bottom. Column A is
' looked up in Deleted_ShtName1 to fill Parent and PrimaryGroup, and NetBalance is column B minus
' column C. Act_ShtName, Deleted_ShtName1 and LedgersCnt must be set before the call. Every step
' works through the active sheet and selection, so each depends on the Select before it.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form




    Private Sub Account_NegativeLedger()
        ' Mapping Primary Group 

        Globals.ThisAddIn.Application.Sheets("" & Act_ShtName & "").Select()

        Dim Last_Range As Integer

        ' The used-range row count is taken as the last data row, which holds only when the used
        ' range starts in row 1; every fill, copy and sort below stops at this row.
        Last_Range = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

        ' AutoFilter toggles, and it is called here and again at the end, so the sheet finishes in
        ' the filter state it started in.
        Globals.ThisAddIn.Application.Selection.AutoFilter()

        'Mapping Primary Group

        Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"

        Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        ' These are exact-match lookups of column A against columns 1 to 3, rows 2 to LedgersCnt,
        ' of Deleted_ShtName1; column 2 gives Parent and column 3 gives PrimaryGroup, and a key
        ' that is not found yields #N/A.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-3]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-4]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E" & Last_Range & ""))

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E" & Last_Range & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Select()
        ' Inserting a blank column D pushes Parent and PrimaryGroup to E and F; Excel shifts their
        ' relative references, so they still look up column A.
        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight, CopyOrigin:=XlInsertFormatOrigin.xlFormatFromLeftOrAbove)

        'CYB & CLB
        'CYB & CLB
        Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetBalance"

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        ' NetBalance is column B minus column C, so 100 in B and 250 in C gives -150.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & Last_Range & ""))

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:D" & Last_Range & "").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.AutoFit()


        ' Keep only the values of the Net Balance and the looked-up groups
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()

        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()

        ' D through F are pasted back as values, so the results no longer depend on the lookup
        ' sheet or on later column moves; #N/A stays as an error value.
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F" & Last_Range & "").Select
        Globals.ThisAddIn.Application.Selection.Copy()

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:F" & Last_Range & "").Select()
        With Globals.ThisAddIn.Application.Selection
            .HorizontalAlignment = Constants.xlLeft
            .VerticalAlignment = Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Constants.xlContext
            .MergeCells = False
        End With

        Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToLeft).Select()

        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()

        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & Act_ShtName & "").Sort.SortFields.Clear()
        ' A descending sort on NetBalance places a -150 row below every positive balance.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & Act_ShtName & "").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("" & Act_ShtName & "").Sort
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:F" & Last_Range & ""))
            ' Header is off because the range starts at row 2, which leaves the titles in row 1 in
            ' place.
            .Header = XlYesNoGuess.xlNo
            .MatchCase = False
            .Orientation = Constants.xlBoth
            .SortMethod = XlSortMethod.xlPinYin
            .Apply()
        End With
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

    End Sub


End Class
