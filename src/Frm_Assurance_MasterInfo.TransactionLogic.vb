' Adds Parent and PrimaryGroup columns to the Org_SheetName sheet by looking up each row's column
' A key in the Deleted_ShtName1 sheet, then fixes the results as values, sorts the rows and tidies
' the layout. TransactionLogic drives Excel through the selection, so each step acts on whatever
' the previous step selected and the order of steps matters. It relies on Org_SheetName,
' Deleted_ShtName1 and LedgersCnt being set before it runs.
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools

#Disable Warning BC42304
#Disable Warning BC42105
#Disable Warning BC42105
#Disable Warning BC42105
#Disable Warning BC42105
#Disable Warning BC42105
#Disable Warning BC42105

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub TransactionLogic()

        Globals.ThisAddIn.Application.Sheets(Org_SheetName).Select()

        Dim Lastrow As Integer
        ' The used range's row count serves as the last data row, which only holds while the used
        ' range starts at row 1; data in A1:E500 gives 500.
        Lastrow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' From column F, RC[-5] is column A of the same row, matched exactly (0) against rows 2 to
        ' LedgersCnt of the lookup sheet, returning its second column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 =
          "=VLOOKUP(RC[-5]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' From column G, RC[-6] also points at column A; this lookup returns the third column.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 =
            "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C4,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G2").Select()
        ' The relative formulas shift row by row as they fill down to Lastrow.
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Lastrow))
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2:G" & Lastrow & "").Select()

        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("F2").Select()
        ' Pasting values removes the dependence on the lookup sheet, but unmatched keys keep #N/A
        ' as a value.
        Globals.ThisAddIn.Application.Selection.PasteSpecial _
  (Paste:=XlPasteType.xlPasteValues, _
   Operation:=Excel.Constants.xlNone, _
  SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
        ' Selection.AutoFilter toggles the filter arrows on the header row.
        Globals.ThisAddIn.Application.Selection.AutoFilter()

        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
        ' Rows are ordered by column E, descending, with row 1 kept as the header.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & Lastrow), SortOn:=XlSortOn.xlSortOnValues, _
        Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:G" & Lastrow))
            .Header = XlYesNoGuess.xlYes
            .MatchCase = False
            .Orientation = Excel.Constants.xlTopToBottom
            .SortMethod = XlSortMethod.xlPinYin
            .Apply()
        End With


        Try
            ' Turning alerts off hides the prompt shown when no #N/A cell is found, and any error
            ' from the replace is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
            With Globals.ThisAddIn.Application.Selection
                .Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole, _
                 SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)
            End With
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception

        End Try

        ' Autofitting after the replace sizes columns F and G to their final values.
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

    End Sub

End Class
