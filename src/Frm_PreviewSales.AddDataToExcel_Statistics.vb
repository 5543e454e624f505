' Exports the rows of DataGridView1 to a new Excel worksheet added at the end of the active
' workbook. The grid is first copied into a DataTable keyed by the grid column names. That table
' is then written row by row, and the text in each row's first cell decides whether the row goes
' in as plain text, as dates kept as text, or as comma-formatted amounts. Writing starts at sheet
' row 2, and the empty row 1 is deleted afterwards so the data moves up to the top.
Partial Public Class Frm_PreviewSales
    Inherits Form

    Public Sub AddDataToExcel_Statistics()
        Dim SheetAdded As Boolean = False
        Try
            Dim ExcelSheetNames As String
            ExcelSheetNames = Nothing
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ' The new sheet goes after the current last sheet and becomes the active sheet, which
            ' every later ActiveSheet call relies on.
            Globals.ThisAddIn.Application.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), Type.Missing, Microsoft.Office.Interop.Excel.XlSheetType.xlWorksheet)
            ' SheetAdded tells the cleanup block after the outer Try that there is a new sheet to
            ' tidy.
            SheetAdded = True
            Try
                ' Errors here are swallowed, so if the name lookup or rename fails the export
                ' still runs on the sheet's default name.
                ExcelSheetNames = GlobalVariable1.ListOfSheetNames("Statistics")
                Globals.ThisAddIn.Application.ActiveSheet.Name = ExcelSheetNames
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").ColumnWidth = 20
                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").ColumnWidth = 20
            Catch ex As Exception

            End Try
            ' Create a new DataTable to hold the data
            Dim dataTable As New DataTable()

            ' Add columns to the DataTable
            For Each column As DataGridViewColumn In DataGridView1.Columns
                ' Columns are keyed by the grid column Name, which is reused to find each cell
                ' when rows are copied. Header text only goes into Caption and is never written to
                ' the sheet.
                dataTable.Columns.Add(column.Name)
                dataTable.Columns(column.Name).Caption = column.HeaderText
            Next

            ' Add rows to the DataTable
            For Each row As DataGridViewRow In DataGridView1.Rows
                Dim tableRow As DataRow = dataTable.NewRow()
                For Each column As DataColumn In dataTable.Columns
                    tableRow(column.ColumnName) = row.Cells(column.ColumnName).Value
                Next
                dataTable.Rows.Add(tableRow)
            Next
            Dim newDataTable As DataTable = dataTable
            Dim NCol As Integer = 0
            Dim Rw As Integer = 0

            Dim LastDate As Date = Nothing
            Dim LastString As String = Nothing
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            For Each dr As DataRow In newDataTable.Rows
                Dim dataColumn As DataColumn
                Rw += 1
                NCol = 0
                For Each dataColumn In newDataTable.Columns
                    LastDate = Nothing
                    LastString = ""
                    NCol += 1
                    ' For example, a first cell reading "Invoice Date" sends the whole row here.
                    ' The apostrophe makes Excel keep each value as text instead of converting it,
                    ' and every column except the first is right-aligned.
                    If dr(0).ToString.Contains("Date") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(Rw + 1, NCol) = "'" & dr(dataColumn.ColumnName).ToString
                        If Not NCol = 1 Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(Rw + 1, NCol).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        End If

                    ElseIf (dr(0).ToString.Contains("Debits") Or dr(0).ToString.Contains("Credits") Or dr(0).ToString.Contains("IGST") Or dr(0).ToString.Contains("SGST") Or dr(0).ToString.Contains("CGST") Or dr(0).ToString.Contains("Cess") Or dr(0).ToString.Contains("Credits") Or dr(0).ToString.Contains("Sales")) And Not dr(0).ToString.Contains("No.") Then
                        If NCol = 1 Then
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(Rw + 1, NCol).Value = dr(dataColumn.ColumnName)
                            Catch ex As Exception

                            End Try
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(Rw + 1, NCol).NumberFormat = "0.00"
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(Rw + 1, NCol).Style = "Comma"
                            Try
                                ' Commas are stripped, so "1,234.50" arrives as "1234.50", which
                                ' Excel can read as a number in the comma style.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(Rw + 1, NCol).Value = dr(dataColumn.ColumnName).ToString.Replace(",", "")
                            Catch ex As Exception

                            End Try

                        End If


                    Else
                        ' Any other row is written as plain strings.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(Rw + 1, NCol) = dr(dataColumn.ColumnName).ToString
                    End If
                Next
            Next

        Catch ex As Exception
            ' Any failure ends the export at that point, so rows already written stay on the
            ' sheet.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' This runs outside the outer Try, so it also runs after a failed export, once the new
        ' sheet has been added.
        If SheetAdded Then
            ' Deleting row 1 shifts the data written from row 2 up to row 1. The widths are then
            ' set again and A1 is selected, so the sheet opens at its top.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A:A").ColumnWidth = 20
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").ColumnWidth = 20
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        End If


    End Sub
End Class
