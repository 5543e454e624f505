' Copies the rows of DataGridView1 into a DataTable, adds a worksheet after the last sheet of the
' active workbook and writes each value into it cell by cell. The text of each row's first cell
' picks how that row is written: as forced text, as amounts with two decimals, or as plain text.
' TypeOfData chooses which label tests apply. Writing starts at sheet row 2, and row 1 is deleted
' at the end so the first grid row moves to the top. Any error stops the export and is shown in a
' message box.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports Microsoft.Office.Core

Partial Public Class Frm_PreviewServices
    Inherits System.Windows.Forms.Form

    Public Sub AddDataToExcel_Statistics()
        Try

            Dim NameOfSheet As String = Nothing
            ' Both settings stay off when this method returns.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            'Start To create Excel
            Globals.ThisAddIn.Application.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), , Excel.XlSheetType.xlWorksheet)
            ' The Add call above makes the new sheet the active one, and every later ActiveSheet
            ' write depends on that. If naming fails, the error is swallowed and the sheet keeps
            ' Excel's default name.
            Try
                NameOfSheet = ListOfSheetNames("Statistics")
                Globals.ThisAddIn.Application.ActiveSheet.Name = NameOfSheet
            Catch ex As Exception

            End Try

            ' Columns are keyed by the grid column's Name, which the row copy below uses to look
            ' up cells. HeaderText is kept only as the caption and is never written to the sheet.
            Dim dt As New DataTable()
            For Each col As DataGridViewColumn In DataGridView1.Columns
                dt.Columns.Add(col.Name)
                dt.Columns(col.Name).Caption = col.HeaderText
            Next

            ' Add rows 
            For Each GridRow As DataGridViewRow In DataGridView1.Rows
                Dim datarow As DataRow = dt.NewRow
                For Each c As DataColumn In dt.Columns
                    datarow(c.ColumnName) = GridRow.Cells(c.ColumnName).Value
                Next
                dt.Rows.Add(datarow)
            Next

            ' DataTable is a reference type, so this is the same table as dt, not a copy.
            Dim DataTable_No_object As DataTable = dt
            Dim rownumber As Integer = 0
            Dim ColumnNumber As Integer = 0
            Dim Dt_Value As DateTime = Nothing
            Dim dt_string As String = Nothing
            ' No header row is written. Data lands from row 2 because of rownumber + 1, and row 1
            ' is removed at the end.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True
            ' The "ReceiptPayment" rule treats a row as amounts only when its label names Debits,
            ' Credits, Receipt or Payment and also contains "Sum". For example, "Sum of Receipts"
            ' is written as amounts, while "Receipts" alone is written as plain text.
            If (TypeOfData = "ReceiptPayment") Then
                For Each DataRowOfDatatable As DataRow In DataTable_No_object.Rows
                    rownumber = rownumber + 1
                    ColumnNumber = 0
                    For Each Datacoloumn As DataColumn In DataTable_No_object.Columns
                        Dt_Value = Nothing
                        dt_string = ""
                        ColumnNumber = ColumnNumber + 1
                        ' The first cell of each row is its label and picks the rule for the whole
                        ' row. A DBNull label reads as empty text and takes the plain rule.
                        If DataRowOfDatatable(0).ToString.Contains("Date") Then
                            ' The leading apostrophe makes Excel store the value as text, so date
                            ' strings are not reinterpreted. Only the value columns are
                            ' right-aligned; the label in column 1 is not.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber) = "'" & DataRowOfDatatable(Datacoloumn.ColumnName).ToString
                            If ColumnNumber <> 1 Then
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            End If
                        ElseIf (DataRowOfDatatable(0).ToString.Contains("Debits") Or DataRowOfDatatable(0).ToString.Contains("Credits") Or DataRowOfDatatable(0).ToString.Contains("Receipt") Or DataRowOfDatatable(0).ToString.Contains("Payment")) And DataRowOfDatatable(0).ToString.Contains("Sum") Then
                            If ColumnNumber = 1 Then
                                Try
                                    ' Column 1 holds the row label, so it is written as is,
                                    ' without number formatting.
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).Value = DataRowOfDatatable(Datacoloumn.ColumnName)

                                Catch ex As Exception

                                End Try
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).NumberFormat = "0.00"
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).Style = "Comma"
                                Try
                                    ' Removing thousands separators lets Excel read the text as a
                                    ' number, for example "1,234.50" becomes 1234.50. If the write
                                    ' fails, the cell keeps its formatting but stays empty.
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).Value = DataRowOfDatatable(Datacoloumn.ColumnName).ToString.Replace(",", "")
                                Catch ex As Exception

                                End Try
                            End If
                        Else
                            ' DBNull values become empty text here.
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber) = DataRowOfDatatable(Datacoloumn.ColumnName).ToString
                        End If
                    Next
                Next
            Else
                For Each DataRowOfDatatable As DataRow In DataTable_No_object.Rows
                    rownumber = rownumber + 1
                    ColumnNumber = 0
                    For Each Datacoloumn As DataColumn In DataTable_No_object.Columns
                        Dt_Value = Nothing
                        dt_string = ""
                        ColumnNumber = ColumnNumber + 1
                        If DataRowOfDatatable(0).ToString.Contains("Date") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber) = "'" & DataRowOfDatatable(Datacoloumn.ColumnName).ToString

                        ElseIf (DataRowOfDatatable(0).ToString.Contains("Debits") Or DataRowOfDatatable(0).ToString.Contains("Credits")) And Not DataRowOfDatatable(0).ToString.Contains("No.") Then
                            If ColumnNumber = 1 Then
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).Value = DataRowOfDatatable(Datacoloumn.ColumnName)

                                Catch ex As Exception

                                End Try
                            Else
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).NumberFormat = "0.00"
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).Style = "Comma"
                                Try
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber).Value = DataRowOfDatatable(Datacoloumn.ColumnName).ToString.Replace(",", "")
                                Catch ex As Exception

                                End Try
                            End If
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rownumber + 1, ColumnNumber) = DataRowOfDatatable(Datacoloumn.ColumnName).ToString
                        End If
                    Next
                Next
            End If

            ' Deleting row 1 with an upward shift moves the data from row 2 up to row 1.
            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
            ' Column widths are fitted only after the delete, so they match the final layout.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

        Catch ex As Exception
            ' Writes made before the error stay on the new sheet.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
