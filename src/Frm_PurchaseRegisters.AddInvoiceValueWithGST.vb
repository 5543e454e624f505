' Turns a voucher sheet into a per-voucher summary. It derives a net DrCr column from two amount
' columns, groups and sums it by voucher type, number and particulars with a SQL query over the
' sheet, and exports the result to a new sheet. That sheet is then sorted and the source sheet
' removed. The shared fields GFName, gREQryStr and s are set before FrmResultsEarlyBinding runs.
' cDs, ShtLookUp and EC_ShtRowCnt are read or filled afterwards.
Imports System.Windows.Forms.VisualStyles
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Data.OleDb
Imports System.Net.Http
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office
Imports System.Math
Imports System.Security.Cryptography

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub AddInvoiceValueWithGST()
        Globals.ThisAddIn.Application.Sheets(EC_ShtName).Select()
        Dim RowCnt As Integer
        ' The row count is taken before any columns are deleted and sets how far the DrCr formula
        ' is filled.
        RowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:H").Select
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = ("DrCr")
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select()
        ' The formula is column F minus column E on the same row, so a row with 100 in E and 30 in
        ' F gets -70.
        Globals.ThisAddIn.Application.ActiveCell().FormulaR1C1 = "=RC[-1]-RC[-2]"
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
        Try
            ' Errors from AutoFill are swallowed, so the copy below proceeds with whatever G2:G
            ' holds.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & RowCnt))
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2:G" & RowCnt).Select
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
        ' Pasting values replaces the formulas with numbers, so deleting E:F afterwards cannot
        ' turn them into broken references.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False

        Globals.ThisAddIn.Application.ActiveSheet.Columns("G:G").EntireColumn.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").Select
        ' After this delete, DrCr moves from G to E. The header "DrCr" written above is the column
        ' name the query sums.
        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select


        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            STartProgressBar()
            Dim TableName As String
            TableName = Globals.ThisAddIn.Application.ActiveSheet.Name
            GFName = "DayBook_Extract"
            Dim SQLStr As String
            ' The sheet is queried as a table named after it with a trailing "$". Rows are grouped
            ' by VchType, VchNo and Particulars, and each group's DrCr total is rounded to two
            ' decimals.
            SQLStr = "Select [Particulars] as ClassifyOn_Particulars,Round(Sum([DrCr]),2) as [SumOfDrCr],[VchType],[VchNo] From [" & TableName & "$] Group By [VchType],[VchNo],[Particulars] Order By [Particulars] Asc"
            gREQryStr = SQLStr
            s = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            Dim FrmNav As New FrmNavigate()
            With FrmNav
                If FrmResultsEarlyBinding() Then
                    ' On an empty result the method returns here, leaving the source sheet in
                    ' place.
                    If cDs.Tables(0).Rows.Count = 0 Then
                        EndProgressBar()
                        MessageBox.Show("No Records Found", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.ScreenUpdating = False
                    .LoadClassify()
                    .ExportToExcel()
                    ' The export is expected to leave its new sheet active. Its name is kept so
                    ' the sort below can target it.
                    ShtLookUp = Globals.ThisAddIn.Application.ActiveSheet.Name
                End If
            End With
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' This row count is read from the active exported sheet, not the source sheet.
        EC_ShtRowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Dim RowCount As Integer
        RowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtLookUp).Sort.SortFields.Clear()
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtLookUp).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(ShtLookUp).Sort
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A2:D" & RowCount))
            ' The range starts at row 2, so no header row is declared. Rows are ordered ascending
            ' by column D.
            .Header = XlYesNoGuess.xlNo
            .MatchCase = False
            .Orientation = XlSortOrientation.xlSortColumns
            .SortMethod = XlSortMethod.xlPinYin
            .Apply()
        End With
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Alerts were turned off earlier, so Excel deletes the source sheet without asking for
        ' confirmation.
        Globals.ThisAddIn.Application.Sheets(EC_ShtName).Delete()
    End Sub

End Class
