Imports System.IO
Partial Public Class Frm_PreviewSalary
    Inherits System.Windows.Forms.Form


#Region "Export_to_Excel_Statistics_Dynamically"

    ''' <summary>
    ''' Copies every row of DataGridView1 into a new sheet placed after the last sheet of the active
    ''' workbook. Any exception ends the export silently, leaving the sheet partly filled.
    ''' </summary>
    Sub AddDataToExcel_Statistics()
        Try
            Dim strGlReportListNo As String = Nothing
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            'Now Add the data into the Excel File
            'Add A New Worksheet
            Globals.ThisAddIn.Application.Worksheets.Add(Type.Missing, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), Type.Missing, Microsoft.Office.Interop.Excel.XlSheetType.xlWorksheet)
            ' Renaming fails if the name is already taken or invalid. The error is ignored, and
            ' the sheet keeps its default name.
            Try
                'Name the Sheet to Statistics
                strGlReportListNo = GlobalVariable1.ListOfSheetNames("Statistics")
                Globals.ThisAddIn.Application.ActiveSheet.Name = strGlReportListNo
            Catch ex As Exception

            End Try
            'Create a DataTable as the databinding source
            Dim danhsachbanghi As DataTable = New DataTable()
            ' Columns are keyed by grid column name so the cell lookup below can match them by
            ' name.
            For Each column As DataGridViewColumn In DataGridView1.Columns
                danhsachbanghi.Columns.Add(column.Name)
                danhsachbanghi.Columns(column.Name).Caption = column.HeaderText
            Next
            'Add data which added into the DataTable
            For Each row As DataGridViewRow In DataGridView1.Rows
                Dim nowDatarow As DataRow = danhsachbanghi.NewRow()
                For Each col As DataColumn In danhsachbanghi.Columns
                    'tim kiem row trong datatable danhsachbanghi voi row
                    nowDatarow(col.ColumnName) = row.Cells(col.ColumnName).Value
                Next
                'inset row
                danhsachbanghi.Rows.Add(nowDatarow)
            Next
            'add du lieu o todatable ra excel
            Dim danhSachDuLieu As DataTable = danhsachbanghi
            Dim col_Index As Integer = 0
            Dim row_Index As Integer = 0
            Dim somedate As DateTime = Nothing
            Dim LoaiGiaTri As String = Nothing
            'To Bold Headings Row of Excel File
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            For Each row As DataRow In danhSachDuLieu.Rows
                row_Index += 1
                col_Index = 0
                For Each col As DataColumn In danhSachDuLieu.Columns
                    somedate = Nothing
                    LoaiGiaTri = ""
                    col_Index += 1
                    'Check Date Time to change text Horizontal Alignment further to the right
                    If row(0).ToString.Contains("Date") Then
                        ' The leading apostrophe makes Excel keep the value as text, so date
                        ' strings are not turned into serial dates. The apostrophe itself is not
                        ' shown in the cell.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(row_Index + 1, col_Index) = "'" + row(col.ColumnName).ToString
                        ' Column 1 holds the row label, so it keeps its default alignment.
                        If col_Index <> 1 Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(row_Index + 1, col_Index).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        End If

                    ElseIf (row(0).ToString.Contains("Debits") Or row(0).ToString.Contains("Credits")) And row(0).ToString.Contains("No.") = False Then
                        If col_Index = 1 Then
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(row_Index + 1, col_Index).Value = row(col.ColumnName)
                            Catch ex As Exception

                            End Try
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(row_Index + 1, col_Index).NumberFormat = "0.00"
                            'use the below line code to get the format like 1,000'00
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(row_Index + 1, col_Index).Style = "Comma"
                            Try
                                ' Thousands separators are stripped first so Excel stores a
                                ' number. For example, "1,234.50" becomes 1234.5, and the Comma
                                ' style shows the separator again.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(row_Index + 1, col_Index).Value = row(col.ColumnName).ToString.Replace(",", "")
                            Catch ex As Exception

                            End Try
                        End If

                    Else
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(row_Index + 1, col_Index) = row(col.ColumnName).ToString
                    End If

                Next
            Next
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            ' Data was written from row 2 on, so row 1 is empty. Deleting it with an upward shift
            ' moves the first grid row into row 1.
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
            'Expand Excel Columns Automatically according to their text size
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()
            'Select First Cell of Worksheet
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        Catch ex As Exception

        End Try

    End Sub

#End Region
End Class
