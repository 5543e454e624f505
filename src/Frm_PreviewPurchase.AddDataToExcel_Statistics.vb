' Exports the preview grid into a new Excel worksheet placed after the last sheet of the active
' workbook. It first copies every grid row into a DataTable keyed by the grid's column names. Each
' row is then written cell by cell, with the first cell's label deciding the format: date rows as
' text, tax and amount rows as numbers, all others as plain text.
Imports System.Reflection
Imports Microsoft.Office.Interop
Imports Microsoft.Win32

Imports iTextSharp.text
Imports iTextSharp.text.pdf


Partial Public Class Frm_PreviewPurchase
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every grid row into a new worksheet added after the last sheet; any error ends the
    ''' export with a message.
    ''' </summary>
    Public Sub AddDataToExcel_Statistics()
        Try
            Dim strTitle As String = Nothing
            ' Screen redraw and Excel prompts are switched off while cells are written one at a
            ' time.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' The added sheet becomes the active sheet, so every later ActiveSheet reference
            ' targets it.
            Globals.ThisAddIn.Application.Worksheets.Add(Before:=Missing.Value, After:=Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count), Count:=Missing.Value, Type:=Excel.XlSheetType.xlWorksheet)
            Try
                ' If the lookup or the rename fails, the error is swallowed and the sheet keeps
                ' Excel's default name.
                strTitle = GlobalVariable1.ListOfSheetNames("Statistics")
                Globals.ThisAddIn.Application.ActiveSheet.Name = strTitle
            Catch ex As Exception
            End Try
            Dim tblFilter As DataTable = New DataTable()
            For Each column As DataGridViewColumn In DataGridView1.Columns

                tblFilter.Columns.Add(column.Name)
                tblFilter.Columns(column.Name).Caption = column.HeaderText
            Next

            For Each row As DataGridViewRow In DataGridView1.Rows

                Dim apprRow As DataRow = tblFilter.NewRow()
                For Each col As DataColumn In tblFilter.Columns
                    ' Grid cells are looked up by column name, which works because the table's
                    ' columns were created from the grid's column names.
                    apprRow(col.ColumnName) = row.Cells(col.ColumnName).Value
                Next
                tblFilter.Rows.Add(apprRow)

            Next

            ' This is the same table object, not a copy.
            Dim newtblFilter = tblFilter

            Dim iRow As Integer = 0
            Dim iCol As Integer = 0
            Dim _tempDate As Date = Nothing
            Dim _tempText As String = Nothing


            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Font.Bold = True

            ' Data is written from sheet row 2 (iRow + 1). Row 1 is deleted afterwards so the data
            ' moves up to start at row 1.
            For Each dataRow As DataRow In newtblFilter.Rows
                iRow = iRow + 1
                iCol = 0
                For Each dc As DataColumn In newtblFilter.Columns

                    _tempDate = Nothing
                    _tempText = ""

                    iCol = iCol + 1
                    ' The row's type comes from its first cell. A leading apostrophe stores date
                    ' values as text, so Excel does not convert them.
                    If dataRow.Item(0).ToString.Contains("Date") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow + 1, iCol) = "'" & dataRow(dc.ColumnName).ToString

                        If Not iCol = 1 Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow + 1, iCol).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        End If

                    ElseIf (dataRow.Item(0).ToString.Contains("Debits") Or dataRow.Item(0).ToString.Contains("Credits") Or dataRow.Item(0).ToString.Contains("IGST") Or dataRow.Item(0).ToString.Contains("SGST") Or dataRow.Item(0).ToString.Contains("CGST") Or dataRow.Item(0).ToString.Contains("Cess") Or dataRow.Item(0).ToString.Contains("Credits") Or dataRow.Item(0).ToString.Contains("Purchases")) And (dataRow.Item(0).ToString.Contains("No.") = False) Then

                        ' Column 1 holds the label, so it is written unformatted. Later columns
                        ' hold amounts.
                        If iCol = 1 Then

                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow + 1, iCol).Value = dataRow(dc.ColumnName)
                            Catch ex As Exception

                            End Try

                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow + 1, iCol).NumberFormat = "0.00"
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow + 1, iCol).Style = "Comma"
                            Try
                                ' Thousands separators are stripped before writing so Excel can
                                ' parse the number. For example, "1,234.50" is written as 1234.50,
                                ' while a label such as "No. of Purchases" fails the "No." test
                                ' and falls through to plain text.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow + 1, iCol).Value = dataRow(dc.ColumnName).ToString.Replace(",", "")
                            Catch ex As Exception

                            End Try
                        End If


                    Else


                        Globals.ThisAddIn.Application.ActiveSheet.Cells(iRow + 1, iCol) = dataRow(dc.ColumnName).ToString

                    End If

                Next
            Next


            Globals.ThisAddIn.Application.ActiveSheet.Rows("1:1").Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)

            ' Column widths are fitted only after all values are written.
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()


        Catch ex As Exception
            ' Any failure stops the export, and cells already written stay on the new sheet.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
