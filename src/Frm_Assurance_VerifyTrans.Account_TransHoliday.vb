' Reshapes the transaction sheet named by Act_ShtName in the running Excel workbook. It drops two
' columns, adds a net balance for each row, looks up each row's parent and primary group on the
' ledger sheet named by Deleted_ShtName1, and sorts the rows by net balance. Each derived column
' is written as a formula, filled down to the last used row, then replaced by its values. Before
' this runs, the shared fields Act_ShtName, Deleted_ShtName1 and LedgersCnt must already hold
' existing sheet names and the ledger sheet's last row.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting
Imports T_CAAT.CustomTabControl
Imports Excel = Microsoft.Office.Interop.Excel
Imports PRISAREX_GRD.GlobalClass
Imports Microsoft.Office.Core
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Net.Http
Imports Newtonsoft.Json
Imports iTextSharp.text.pdf
Imports System.Management
Imports PRISAREX_PF
Imports Microsoft.VisualBasic
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

    Private Sub Account_TransHoliday()
        Dim i As Integer

        ' Each step below acts on the current selection or active cell, so moving a Select call
        ' changes which cells get edited.
        Globals.ThisAddIn.Application.Sheets(Act_ShtName).Select()
        ' The used-range row count serves as the last data row for every fill and for the sort,
        ' which assumes the data starts at row 1; for example, a header plus 100 rows gives i =
        ' 101, so rows 2 to 101 are filled.
        i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()

        Globals.ThisAddIn.Application.ActiveSheet.Columns("I:J").Select()
        ' Deleting I:J shifts the later columns left, which frees I, J and K for the three derived
        ' columns.
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "NetBalance"
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' The relative formula subtracts column H from column G in the same row; for example, G =
        ' 500 and H = 200 give 300.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=RC[-2]-RC[-1]"
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & i))
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2:I" & i).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        ' Pasting values over the filled formulas fixes the results, so later deletes, sorts or
        ' edits to G:H no longer change them.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("K1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
        ' This is an exact-match lookup of column D against columns A:C of the ledger sheet, rows
        ' 2 to LedgersCnt; result column 2 fills Parent here, and result column 3 fills
        ' PrimaryGroup in K.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-6]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("K2").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-7]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"

        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K" & i))
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2:K" & i).Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("J2").Select()
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Columns("J:K").Select()
        ' A ledger code missing from the lookup sheet yields #N/A, and the whole-cell match aims
        ' only at those cells.
        Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
        Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
        Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()

        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select()
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Clear()
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("I2"),
        SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Act_ShtName).Sort
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:K" & i))
            ' The range already starts at row 2, so the header row stays out of the sort, and
            ' columns A:K move together to keep each row intact.
            .Header = Excel.XlYesNoGuess.xlNo
            .MatchCase = False
            .Orientation = Excel.Constants.xlBoth
            .SortMethod = Excel.XlSortMethod.xlPinYin
            .Apply()
        End With
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
    End Sub


End Class
