' Exports the rows shown in the preview grid to a new sheet at the end of the active Excel
' workbook through the add-in's Application object, then formats, sorts and saves that workbook.
' The grid's visible columns are copied into a DataTable, the key columns are reordered, and the
' values are written cell by cell from row 2, with the captions in row 1. Optional steps depend on
' shared flags in GlobalVariable1 and on form fields: an "IS Optional" column, rounding, and a
' statistics export. Screen updating and alerts are switched off at the start and switched back on
' only in the failure path, which also rethrows the error.
Imports System.IO.Path
Imports System.Reflection.Missing
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Excel = Microsoft.Office.Interop.Excel
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports Newtonsoft

Partial Public Class Frm_PreviewSales
    Inherits Form

    Protected Sub AddDataToExcel()
        Try

            WINCER_PF.processThread.Show("Exporting to excel...Please wait")
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The new sheet is added after the current last sheet and becomes the active sheet, so
            ' every later ActiveSheet reference in this method writes to it.
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), , Excel.XlSheetType.xlWorksheet)

            Try
                ' The sheet name comes from ListOfSheetNames, keyed by the report type and, for
                ' sales, by the rbSales, SalesPurchase and SalesReturn flags. If no branch
                ' matches, sheetnameSaved keeps whatever value it already held.
                If GlobalVariable1.CheckReturnvalue = "sales" Then
                    If GlobalVariable1.rbSales = True Then
                        sheetnameSaved = GlobalVariable1.ListOfSheetNames("SalesVch")
                    ElseIf GlobalVariable1.SalesPurchase = True Then
                        sheetnameSaved = GlobalVariable1.ListOfSheetNames("Sales&PurchaseVchr")
                    ElseIf GlobalVariable1.SalesReturn = True Then
                        sheetnameSaved = GlobalVariable1.ListOfSheetNames("Sales&SalesReturnsVchr")
                    ElseIf GlobalVariable1.SalesReturn = False And GlobalVariable1.SalesPurchase = False And GlobalVariable1.SalesReturn = False Then
                        sheetnameSaved = GlobalVariable1.ListOfSheetNames("SalesVch")
                    End If
                ElseIf GlobalVariable1.CheckReturnvalue = "purchasereturn" Then
                    sheetnameSaved = GlobalVariable1.ListOfSheetNames("PurchaseReturnVch")
                ElseIf GlobalVariable1.CheckReturnvalue = "purchase" Then
                    sheetnameSaved = GlobalVariable1.ListOfSheetNames("PurchaseVch")
                ElseIf GlobalVariable1.CheckReturnvalue = "salesreturn" Then
                    sheetnameSaved = GlobalVariable1.ListOfSheetNames("SalesReturnVch")
                End If
                ' If the lookup or the rename throws, the inner catch skips both this line and the
                ' finalsheetname update, and the sheet keeps the default name Excel gave it.
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnameSaved
                GlobalVariable1.finalsheetname = sheetnameSaved
            Catch ex As Exception

            End Try
            ' Only visible grid columns go into the table. Each one is keyed by the column Name
            ' and carries the HeaderText as its Caption, and the caption is what appears in the
            ' sheet header.
            Dim ExcelTable = New DataTable
            For Each col As DataGridViewColumn In dgv_PreviewData.Columns
                If col.Visible Then
                    ExcelTable.Columns.Add(col.Name)
                    ExcelTable.Columns(col.Name).Caption = col.HeaderText
                End If
            Next
            For Each gridRow As DataGridViewRow In dgv_PreviewData.Rows
                Dim datatableRow As DataRow = ExcelTable.NewRow
                For Each column As DataColumn In ExcelTable.Columns
                    ' Cells are looked up by column name, so each table column maps back to the
                    ' grid column it was built from.
                    datatableRow(column.ColumnName) = gridRow.Cells(column.ColumnName).Value
                Next
                ExcelTable.Rows.Add(datatableRow)
            Next
            Try
                ' The fixed column order puts Debit and Credit at ordinals 5 and 6, which become
                ' sheet columns F and G. The later "0.00" and rounding formats rely on that. If
                ' one of these columns is missing, the exception stops the remaining moves, but
                ' the earlier moves stay applied.
                ExcelTable.Columns("SlNo").SetOrdinal(0)
                ExcelTable.Columns("TrDate").SetOrdinal(1)
                ExcelTable.Columns("Led_Name").SetOrdinal(2)
                ExcelTable.Columns("VchType").SetOrdinal(3)
                ExcelTable.Columns("VchNumber").SetOrdinal(4)
                ExcelTable.Columns("Debit").SetOrdinal(5)
                ExcelTable.Columns("Credit").SetOrdinal(6)
            Catch ex As Exception

            End Try

            Dim dtView = New DataView
            dtView = ExcelTable.DefaultView
            ' The default view has no filter or sort, so ToTable gives a copy of every row in the
            ' reordered column order.
            Dim newTable = dtView.ToTable()
            Dim exlI As Integer = 0
            Dim exlRw As Integer = 0
            Dim parseDt As DateTime = Nothing
            Dim ConvertDt As String = Nothing
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            ' The header range to colour depends on the CC, BW and Inventories flags. For example,
            ' CC only gives A1:L1, and all three give A1:V1. If no combination matches, the
            ' selection stays where it was and that range gets coloured instead.
            If CCAvailable = False And BWAvailable = False And InventoriesAvailable = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:H1").Select()
            ElseIf CCAvailable = True And BWAvailable = False And InventoriesAvailable = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
            ElseIf CCAvailable = False And BWAvailable = True And InventoriesAvailable = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:M1").Select()
            ElseIf CCAvailable = True And BWAvailable = True And InventoriesAvailable = False Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()
            ElseIf CCAvailable = True And BWAvailable = True And InventoriesAvailable = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:V1").Select()
            ElseIf CCAvailable = False And BWAvailable = True And InventoriesAvailable = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:R1").Select()
            ElseIf CCAvailable = True And BWAvailable = False And InventoriesAvailable = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:Q1").Select()
            ElseIf CCAvailable = False And BWAvailable = False And InventoriesAvailable = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:L1").Select()
            End If
            With Globals.ThisAddIn.Application.Selection.Font
                .Color = -16776961
                .TintAndShade = 0
            End With
            ' Header captions go into row 1, one column per table column, in table order.
            For Each col As DataColumn In newTable.Columns
                exlI += 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, exlI) = col.Caption
            Next
            ' Cell A1 is overwritten after the captions are written, so the first column's header
            ' is always "Trans Id" whatever its caption was.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1) = "Trans Id"


            ' exlRw counts data rows from 1 and each is written one row lower, so the first table
            ' row lands in sheet row 2 under the header.
            For Each gridRow As DataRow In newTable.Rows
                exlRw += 1
                exlI = 0
                For Each column As DataColumn In newTable.Columns
                    parseDt = Nothing
                    ConvertDt = ""
                    exlI += 1
                    ' Date columns are converted to an OLE Automation serial number and then given
                    ' a dd-MM-yyyy display format. If conversion fails, ConvertDt stays empty and
                    ' a blank cell is written.
                    If column.ColumnName = "TrDate" Or column.ColumnName = "ValueDate" Or column.ColumnName = "SupplierDate" Or column.ColumnName = "BillDueDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(exlRw + 1, exlI).NumberFormat = "General"
                        Try
                            parseDt = Convert.ToDateTime(gridRow(column.ColumnName))
                            ConvertDt = parseDt.ToOADate.ToString
                        Catch ex As Exception
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(exlRw + 1, exlI) = ConvertDt
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(exlRw + 1, exlI).NumberFormat = "dd-MM-yyyy"
                    ElseIf column.ColumnName = "VchNumber" Then
                        Try
                            ' VchNumber is assigned as the raw object rather than as a string. If
                            ' the assignment fails, the cell is left empty and the loop continues.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(exlRw + 1, exlI).Value = gridRow(column.ColumnName)
                        Catch ex As Exception
                        End Try
                    Else
                        ' Every other column is written as text through ToString, so null database
                        ' values become empty strings.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(exlRw + 1, exlI) = gridRow(column.ColumnName).ToString
                    End If
                Next
            Next

            Try
                ' The sort fields and range are set through the sort object of the sheet named
                ' "SalesVch", but the keys (A, B, D, F) and the range come from the active sheet.
                ' Any failure here is ignored and the data stays in insertion order.
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("SalesVch").Sort.SortFields.Clear()
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("SalesVch").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("A:A"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("SalesVch").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("B:B"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("SalesVch").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("D:D"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("SalesVch").Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("F:F"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
                With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets("SalesVch").Sort
                    .SetRange(Globals.ThisAddIn.Application.ActiveSheet.UsedRange)
                    .Header = Excel.XlYesNoGuess.xlYes
                    .MatchCase = False
                    .Orientation = Excel.Constants.xlBoth
                    .SortMethod = Excel.XlSortMethod.xlPinYin
                    .Apply()
                End With
            Catch ex As Exception

            End Try

            Try
                ' IsOptionalValue works as a one-shot flag. It is cleared after this block whether
                ' the block succeeds or fails, so the next export will not add the column unless
                ' the flag is set again.
                If GlobalVariable1.IsOptionalValue = True Then
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    ' The used range is measured before the new column is added. With data
                    ' starting at A1, 8 columns and 11 rows would put "IS Optional" in column 9 of
                    ' row 1 and fill "Yes" down rows 2 to 11.
                    Dim colcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colcount + 1).Select
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "IS Optional"

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
                        ' The header cell that was just written is found again so its address can
                        ' be taken. REMOVEALPHA's result is then used as the column part of the
                        ' cell and range addresses below.
                        Globals.ThisAddIn.Application.Selection.Find(What:="IS Optional", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                            LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase _
                            :=False, SearchFormat:=False).Select
                        Dim ChkOptionalcol As String = Globals.ThisAddIn.Application.Selection.Address
                        ChkOptionalcol = GlobalVariable1.REMOVEALPHA(ChkOptionalcol)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(ChkOptionalcol + "2").Select
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(ChkOptionalcol & ":" & ChkOptionalcol & "").EntireColumn.AutoFit

                        Globals.ThisAddIn.Application.ActiveSheet.Range(ChkOptionalcol + "2").Select
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Yes"

                        Globals.ThisAddIn.Application.ActiveSheet.Range(ChkOptionalcol + "2").Select
                        ' Autofill copies the "Yes" in row 2 down to row rowcount of the same
                        ' column.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat(String.Concat(ChkOptionalcol & "2:", ChkOptionalcol), rowcount)))
                        Globals.ThisAddIn.Application.ActiveSheet.Range(String.Concat(String.Concat(ChkOptionalcol & "2:", ChkOptionalcol), rowcount)).Select

                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select

                    Catch ex As Exception

                    End Try
                    ' The workbook is saved both before and after the column is added, so a
                    ' failure inside the inner try still leaves the first save in place.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                End If
                GlobalVariable1.IsOptionalValue = False
            Catch ex As Exception
                GlobalVariable1.IsOptionalValue = False
            End Try
            Try
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' Only a whole-cell match in row 1 is replaced, so other cells that merely contain
                ' the text are left alone.
                Globals.ThisAddIn.Application.Selection.Replace(What:="LedgerWiseNarration", _
                    Replacement:="Ledger Wise Narration", LookAt:=Excel.XlLookAt.xlWhole, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            Catch ex As Exception
            End Try

            ' Columns F and G get two decimals here. The rounding step below may replace this with
            ' a whole-number format.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").NumberFormat = "0.00"
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()
            Try
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' If no "MailingName" header exists, Find returns nothing and the Select call
                ' throws. The catch then just returns the selection to A1, and the header colour
                ' is left unchanged.
                Globals.ThisAddIn.Application.Selection.Find(What:="MailingName", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, _
                 LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase _
                 :=False, SearchFormat:=False).Select()
                Dim Mailingname As String = Globals.ThisAddIn.Application.Selection.Address()
                Mailingname = GlobalVariable1.REMOVEALPHA(Mailingname)
                Globals.ThisAddIn.Application.ActiveSheet.Range(Mailingname + "1").Select()
                With Globals.ThisAddIn.Application.Selection.Font
                    ' Resetting this one header's font to automatic undoes the colour that was
                    ' applied to the whole header range earlier.
                    .ColorIndex = Excel.Constants.xlAutomatic
                    .TintAndShade = 0
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End Try
            Try
                ' A RoundOff_Decimal of "0" switches the Debit and Credit columns to a
                ' whole-number display. The cell values themselves are not changed.
                If GlobalVariable1.RoundOff_Decimal = "0" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"
                End If
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
            ' The statistics export runs only when the XML option is not selected, and it runs
            ' before the final save, so its output is included in that save.
            If RB_XML.Checked = False Then
                AddDataToExcel_Statistics()
            End If

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' On any unhandled failure, screen updating and alerts are turned back on and EndPrb
            ' is called before the error is rethrown to the caller.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndPrb()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Throw
        End Try
    End Sub

End Class
