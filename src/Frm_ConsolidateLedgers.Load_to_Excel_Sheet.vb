' Exports the first table of the form's cDs data set to a new worksheet in the active workbook and
' formats it as a readable report. The rows go through a FrmNavigate grid that is never shown: the
' table is bound to it, its cells are copied as tab-separated text to the clipboard, and the text
' is pasted under a header row written straight from the table's column names. Columns are then
' right-aligned and number-formatted by grid column tag and by header wording. Finally the header
' row is frozen, this form is closed and the menus are updated.
Imports System
Imports System.Data.SqlClient
Imports System.Data.DataRow
Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method expects cDs to hold at least one table, and it works on whichever sheet is
    ''' active, so each step relies on the new sheet staying active until the end.
    ''' </summary>
    Sub Load_to_Excel_Sheet()

        Dim Frm_Navigate As New FrmNavigate

        ' Frmname is only a second reference to the same grid form and is cleared at the end.
        Dim Frmname = Frm_Navigate
        ' The table is bound only when it has rows, so an empty table leaves the grid with no rows
        ' and triggers the early exit below.
        If cDs.Tables(0).Rows.Count <> 0 Then
            Frm_Navigate.DataGridView1.DataSource = cDs.Tables(0)
        End If

        ' On the empty path the helper form is disposed and the cursor reset before any sheet is
        ' added, so the workbook stays unchanged.
        If Frm_Navigate.DataGridView1.RowCount = 0 Then
            MessageBox.Show("No Records meet the set Criteria", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Frm_Navigate.Dispose()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim y, X As Integer
        Dim ws As Object

        ' Worksheets.Add is called with Before omitted and After set to the current active sheet,
        ' so the new sheet goes directly after it and becomes the active sheet the rest of the
        ' method uses.
        ws = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
        Try
            ' Renaming fails when the workbook already has a sheet with this name, and the
            ' fallback adds the current minute, for example "Consolidate_Result_7" at 10:07.
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Consolidate_Result"
        Catch ex As Exception
            Globals.ThisAddIn.Application.ActiveSheet.Name = "Consolidate_Result_" & Now.Minute
        End Try


        X = 1
        y = 1
        ' Headers come from the table, not the grid: with 3 columns they go into A1, B1 and C1,
        ' since Excel columns start at 1.
        For y = 0 To cDs.Tables(0).Columns.Count - 1
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, y + 1) = cDs.Tables(0).Columns(y).ToString
        Next

        Dim ArrayofColumnsIndex As New ArrayList
        Try
            ' Grid columns whose Tag is exactly "N", "c" or "D" are remembered for number
            ' formatting later. Any exception stops the scan silently, keeping the indexes already
            ' gathered.
            For Each Col As DataGridViewColumn In Frm_Navigate.DataGridView1.Columns
                If Col.tag = "N" Or Col.tag = "c" Or Col.Tag = "D" Then
                    ArrayofColumnsIndex.Add(Col.Index)
                End If
            Next
        Catch ex As Exception

        End Try
        Dim ExcelSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
        Dim missing As Object = System.Reflection.Missing.Value
        With ExcelSheet
            .Range("A1", missing).EntireRow.Font.Bold = True
        End With

        ' Header text is left out of the copy because row 1 already holds the headers, so the
        ' paste starts with data at row 2.
        Frm_Navigate.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText

        Frm_Navigate.DataGridView1.SelectAll()

        ' After SelectAll, GetClipboardContent holds every grid cell as text, with tabs between
        ' columns and line breaks between rows, which Excel splits back into cells on paste.
        Dim dataObj As DataObject = Frm_Navigate.DataGridView1.GetClipboardContent()

        Dim strPaste As String

        ' Get the data from the grid's clipboard content.

        strPaste = TryCast(dataObj.GetData(DataFormats.UnicodeText), String)

        ' Put the data on the Clipboard.

        Clipboard.SetText(strPaste, TextDataFormat.UnicodeText)


        With ExcelSheet
            ' The target range matches the grid size, for example 5 columns and 100 rows give
            ' "A2:E101", with the last column letter from ConvertToLetter.
            .Range("A2:" & ConvertToLetter(Frm_Navigate.DataGridView1.ColumnCount) & Frm_Navigate.DataGridView1.RowCount + 1, missing).Select
            .Paste()
        End With

        Clipboard.Clear()

        ' Records the final sheet name, including any minute suffix, in temp_sheetnames.
        temp_sheetnames.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

        ' After ExcelSheet is released, the remaining steps reach the sheet again through
        ' ActiveSheet.
        releaseObject1(ExcelSheet)
        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
        ' The whole used range is aligned top-left first, and the right alignments below override
        ' it column by column.
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

        Globals.ThisAddIn.Application.ActiveSheet.Range("B2").Select()
        Globals.ThisAddIn.Application.Selection.entirecolumn.select
        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight


        Globals.ThisAddIn.Application.ActiveSheet.Range("C2").Select()
        Globals.ThisAddIn.Application.Selection.entirecolumn.select
        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

        ' If applying the Comma style to column C fails, the error is ignored and formatting goes
        ' on.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
        Catch ex As Exception

        End Try

        Try
            For i = 0 To ArrayofColumnsIndex.Count - 1
                ' Grid indexes start at 0 and Excel columns at 1, so a tagged grid column at index
                ' 3 formats sheet column 4 (D).
                Globals.ThisAddIn.Application.ActiveSheet.columns(ArrayofColumnsIndex(i) + 1).select

                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            Next

            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Catch ex As Exception

        End Try

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

            Globals.ThisAddIn.Application.ScreenUpdating = False

            Dim AD As String = Nothing
            ' Only header cells in columns 50 down to 1 are checked, so headers further right keep
            ' the earlier formatting. An empty header leaves AD as Nothing, and the Contains call
            ' then throws; the inner Catch skips that column and the loop goes on.
            Dim i As Integer = 50
            Do
                AD = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value
                Try
                    ' Branch order matters: a header such as "Debit Cnt" matches here and gets
                    ' General format for counts, before the plain Debit/Credit branch could give
                    ' it the Comma style. A header with both "Debit" and "Expenditure" is handled
                    ' by the Debit/Credit rules.
                    If AD.Contains("Debit") And AD.Contains("Cnt") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Select
                        Dim addresses As Object
                        addresses = Globals.ThisAddIn.Application.Selection.Address
                        ' The header cell's address goes through REMOVEALPHA, and the result is
                        ' used to select that cell's whole column.
                        addresses = REMOVEALPHA(addresses)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & addresses & "").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                    ElseIf AD.Contains("Credit") And AD.Contains("Cnt") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Select
                        Dim addresses As Object
                        addresses = Globals.ThisAddIn.Application.Selection.Address
                        addresses = REMOVEALPHA(addresses)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & addresses & "").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                    ElseIf AD.Contains("Debit") Or AD.Contains("Credit") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Select
                        Dim addresses As Object
                        addresses = Globals.ThisAddIn.Application.Selection.Address
                        addresses = REMOVEALPHA(addresses)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & addresses & "").EntireColumn.Select

                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    ElseIf AD.Contains("Expenditure") And AD.Contains("Cnt") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Select
                        Dim addresses As Object
                        addresses = Globals.ThisAddIn.Application.Selection.Address
                        addresses = REMOVEALPHA(addresses)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & addresses & "").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.NumberFormat = "General"
                    ElseIf AD.Contains("Expenditure") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Select
                        Dim addresses As Object
                        addresses = Globals.ThisAddIn.Application.Selection.Address
                        addresses = REMOVEALPHA(addresses)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & addresses & "").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    ElseIf AD.Contains("Sum") Or AD.Contains("Total") Then
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Select
                        Dim addresses As Object
                        addresses = Globals.ThisAddIn.Application.Selection.Address
                        addresses = REMOVEALPHA(addresses)
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("" & addresses & "").EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    End If
                Catch ex As Exception

                End Try
                i = i - 1

            Loop While i >= 1

            Globals.ThisAddIn.Application.Cells(1, 1).Select()

        Catch ex As Exception

        End Try

        ' Selecting row 2 before setting FreezePanes freezes the panes above it, so the header row
        ' stays visible while scrolling.
        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

        ' Columns are autofitted again because the Comma styles and number formats applied above
        ' can change how wide the cells need to be.
        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
        ' The consolidation form closes before the menus are updated. The grid form was never
        ' shown, so it is only hidden and disposed.
        Me.Close()

        EnableDisableMenuAfterExcelView()

        Frm_Navigate.Hide()
        Frm_Navigate.Dispose()
        Frmname = Nothing
        Me.Cursor = Cursors.Default

    End Sub

End Class
