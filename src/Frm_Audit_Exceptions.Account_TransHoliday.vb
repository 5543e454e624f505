' Reworks the account sheet named by Act_ShtName into a holiday-transaction exception listing. It
' replaces two columns with a net balance, looks up each row's parent and primary group from the
' ledger sheet named by Deleted_ShtName1, and sorts rows by largest net balance first. Formulas
' are converted to plain values before the sort so that moving rows cannot shift their references.
' The selection-based steps rely on the active sheet staying the one selected at the start.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

#Region "Account Transactions on Holiday"
    Private Sub Account_TransHoliday()
        Globals.ThisAddIn.Application.Sheets(Act_ShtName).Select()
        ' Row count of the used range serves as the last data row, which holds only while data
        ' starts in row 1.
        Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
        ' AutoFilter with no arguments toggles the filter, so an existing filter on the sheet is
        ' removed here and a new one is added again at the end.
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:J").select()
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)

        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetBalance"
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' Column G minus column H, for example 500 minus 200 gives 300 in I2.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & lastRow))
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & lastRow).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' Pasting as values freezes the results so the later sort and column changes cannot alter
        ' them.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("K1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
        ' Both lookups key on column D and need an exact match in the first LedgersCnt rows of
        ' columns A to C of the ledger sheet, with column 2 giving Parent and column 3 giving
        ' PrimaryGroup.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("K2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-7]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K" & lastRow))
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K" & lastRow).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:K").select()
        ' Rows whose key has no ledger match are meant to end up blank rather than showing #N/A.
        Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ActiveSheet.Cells.select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear()
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort
            ' The range starts at row 2 and Header is xlNo, so the title row is left out of the
            ' sort.
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:K" & lastRow))
            .Header = XlYesNoGuess.xlNo
            .MatchCase = False
            .Orientation = Constants.xlBoth
            .SortMethod = XlSortMethod.xlPinYin
            .Apply()
        End With
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        ' Puts a filter back on the header row now that the new columns are in place.
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
    End Sub
#End Region
End Class
