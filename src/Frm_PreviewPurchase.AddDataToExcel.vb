' Exports the rows of dgv_PreviewData into a new worksheet appended to the active workbook of the
' add-in's Excel application, then formats that sheet and saves the workbook. The visible grid
' columns are copied into a DataTable and reordered so SlNo through Credit come first. That table
' is written cell by cell, with captions in row 1 and data from row 2. Shared fields steer the
' run: CheckReturnvalue picks the sheet name, the CCAvailable, BWAvailable and
' InventoriesAvailable flags pick the header range to colour, IsOptionalValue adds a "Yes" column
' and is then cleared, and RoundOff_Decimal and RB_XML pick the final formatting steps.
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports WINCER_PF

Partial Public Class Frm_PreviewPurchase
    Inherits Form

    Protected Sub AddDataToExcel()
        Try
            ' The progress display opens before the long run of COM calls, and EndPrb closes it on
            ' both the success path and the error path.
            processThread.Show(("Exporting to excel...Please wait"))
            ' Screen updating and alerts are switched off here to speed up the per-cell writes and
            ' suppress prompts, and this method never switches them back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' Passing the last sheet as the After argument appends the new worksheet at the end
            ' and makes it active, so every later ActiveSheet call writes to it.
            Globals.ThisAddIn.Application.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), Type.Missing, Excel.XlSheetType.xlWorksheet)
            ' If CheckReturnvalue matches neither value, sheetnameSaved keeps whatever it held
            ' before. If Excel rejects the name, the sheet keeps its default name and
            ' finalsheetname is not updated.
            Try
                If CheckReturnvalue = "purchase" Then
                    sheetnameSaved = ListOfSheetNames("PurchaseVch")
                ElseIf CheckReturnvalue = "salesreturn" Then
                    sheetnameSaved = ListOfSheetNames("SalesReturnVch")
                End If
                Globals.ThisAddIn.Application.ActiveSheet.Name = sheetnameSaved
                finalsheetname = sheetnameSaved
            Catch ex As Exception
            End Try


            Dim ItemDataTable As New DataTable()

            ' Only visible columns are copied. The grid column Name becomes the DataTable key, and
            ' HeaderText becomes the caption that is later written as the header text.
            For Each column As DataGridViewColumn In dgv_PreviewData.Columns
                If column.Visible Then
                    ItemDataTable.Columns.Add(column.Name)
                    ItemDataTable.Columns(column.Name).Caption = column.HeaderText
                End If
            Next


            For Each dr As DataGridViewRow In dgv_PreviewData.Rows
                Dim row As DataRow
                row = ItemDataTable.NewRow
                For Each column As DataColumn In ItemDataTable.Columns
                    ' Each cell is looked up by the same name the DataTable column was created
                    ' with, so every lookup matches a grid column.
                    row(column.ColumnName) = dr.Cells(column.ColumnName).Value
                Next
                ItemDataTable.Rows.Add(row)
            Next

            Try
                ' If one of these columns is absent, that line throws and the rest are skipped,
                ' while earlier moves stay applied. For example, if VchType is missing, SlNo,
                ' TrDate and Led_Name sit at positions 0 to 2 and the other columns keep their
                ' grid order.
                ItemDataTable.Columns("SlNo").SetOrdinal(0)
                ItemDataTable.Columns("TrDate").SetOrdinal(1)
                ItemDataTable.Columns("Led_Name").SetOrdinal(2)

                ItemDataTable.Columns("VchType").SetOrdinal(3)
                ItemDataTable.Columns("VchNumber").SetOrdinal(4)
                ItemDataTable.Columns("Debit").SetOrdinal(5)
                ItemDataTable.Columns("Credit").SetOrdinal(6)

            Catch ex As Exception

            End Try


            ' ToTable copies the table in its new column order, and because no sort or filter is
            ' set, rows keep their grid order.
            Dim DVtoDT As New DataView
            DVtoDT = ItemDataTable.DefaultView
            Dim DTFinal As DataTable
            DTFinal = DVtoDT.ToTable

            ' The variable o counts columns and p counts data rows. Data goes to row p+1 because
            ' row 1 holds the headers.
            Dim o = 0
            Dim p = 0
            Dim dating As Date = Nothing
            Dim datestr As String = Nothing

            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            ' Each of the eight flag combinations has its own branch, and only the range selected
            ' here gets the coloured font below, while bold covers all of row 1.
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


            For Each col As DataColumn In DTFinal.Columns
                o = o + 1
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, o) = col.Caption
            Next
            ' Whatever caption ended up in the first column, cell A1 is overwritten with "Trans
            ' Id".
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1) = "Trans Id"
            For Each rw As DataRow In DTFinal.Rows
                p += 1
                o = 0
                For Each col As DataColumn In DTFinal.Columns
                    dating = Nothing
                    datestr = ""
                    o = o + 1
                    ' A date value is stored as its OLE Automation serial number and then
                    ' formatted dd-MM-yyyy so Excel shows it as a date. If the conversion fails,
                    ' for example on DBNull, datestr stays "" and the cell is left blank.
                    If col.ColumnName = "TrDate" Or col.ColumnName = "ValueDate" Or col.ColumnName = "SupplierDate" Or col.ColumnName = "BillDueDate" Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(p + 1, o).NumberFormat = "General"
                        Try
                            dating = Convert.ToDateTime(rw((col.ColumnName)))
                            datestr = dating.ToOADate().ToString()
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Cells(p + 1, o) = datestr
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(p + 1, o).NumberFormat = "dd-MM-yyyy"

                    ElseIf col.ColumnName = "VchNumber" Then
                        ' A failure on one voucher-number cell is swallowed so the export goes on.
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(p + 1, o).Value = rw((col.ColumnName).ToString())

                        Catch ex As Exception

                        End Try
                    Else
                        ' Other values are written as text, and DBNull becomes an empty string.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(p + 1, o) = rw((col.ColumnName)).ToString()
                    End If
                Next
            Next

            Try
                If IsOptionalValue = True Then
                    ' The workbook is saved first so that UsedRange reflects the written data. The
                    ' "IS Optional" header is then placed one column to the right of the used
                    ' range.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Dim colCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim rowcount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, colCount + 1).Select()

                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "IS Optional"
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
                        Globals.ThisAddIn.Application.Selection.Find(What:="IS Optional", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                        LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                        Dim sheetname As String = Globals.ThisAddIn.Application.Selection.Address
                        ' The address of the found header is passed through REMOVEALPHA, and the
                        ' result is joined to row numbers as a column reference.
                        sheetname = REMOVEALPHA(sheetname)
                        Globals.ThisAddIn.Application.ActiveSheet.Range(sheetname + "2").Select()

                        Globals.ThisAddIn.Application.ActiveSheet.Columns(sheetname + ":" + sheetname).EntireColumn.AutoFit()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(sheetname + "2").Select()

                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Yes"
                        Globals.ThisAddIn.Application.ActiveSheet.Range(sheetname + "2").Select()

                        ' Because the header row is filled, UsedRange starts at row 1, so rowcount
                        ' is 1 plus the number of data rows. With 10 data rows, rowcount is 11 and
                        ' "Yes" fills rows 2 through 11.
                        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range(sheetname + "2:" + sheetname & rowcount))

                        Globals.ThisAddIn.Application.ActiveSheet.Range(sheetname + "2:" + sheetname & rowcount).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                End If
                ' The flag is cleared on every run, including failures, so the next export adds no
                ' optional column unless the flag is set again.
                IsOptionalValue = False
            Catch ex As Exception
                IsOptionalValue = False
            End Try
            Try

                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' This does a whole-cell replace within the header row only, so data rows are left
                ' untouched.
                Globals.ThisAddIn.Application.Selection.Replace("LedgerWiseNarration", "Ledger Wise Narration", XlLookAt.xlWhole, XlSearchOrder.xlByRows, False, False, False)

                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception

            End Try



            ' When reordering succeeded, Debit and Credit sit at positions 5 and 6, which are
            ' columns F and G.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").NumberFormat = "0.00"

            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()


            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()

            Try
                Globals.ThisAddIn.Application.Rows("1:1").Select()
                ' If no MailingName header exists, Find returns Nothing and Select throws, and the
                ' Catch block just selects A1. When the header is found, its font colour is reset
                ' to automatic, undoing the colour set earlier if it fell inside that range.
                Globals.ThisAddIn.Application.Selection.Find(What:="MailingName", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas,
                    LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                Dim formulaSearch As String = Globals.ThisAddIn.Application.Selection.Address
                formulaSearch = REMOVEALPHA(formulaSearch)
                Globals.ThisAddIn.Application.ActiveSheet.Range(formulaSearch + "1").Select()
                With Globals.ThisAddIn.Application.Selection.Font
                    .ColorIndex = Constants.xlAutomatic
                    .TintAndShade = 0
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
            End Try




            Try
                ' When RoundOff_Decimal is "0", this whole-number format replaces the two-decimal
                ' format set earlier on F:G.
                If RoundOff_Decimal = "0" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("F:G").Select()
                    Globals.ThisAddIn.Application.Selection.NumberFormat = "0"

                End If
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

            ' The statistics step runs only when RB_XML is unchecked, and it runs before the final
            ' save.
            If RB_XML.Checked = False Then AddDataToExcel_Statistics()

            Globals.ThisAddIn.Application.ActiveWorkbook.Save()

            EndPrb()

        Catch myerror As Exception
            ' On this path the error is shown and EndPrb is called here; the caller turns alerts and
            ' screen updating back on.
            EndPrb()
            MessageBox.Show(myerror.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End Try
    End Sub


End Class
