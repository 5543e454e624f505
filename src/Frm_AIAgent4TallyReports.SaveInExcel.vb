' Exports the rows shown in DGV_Display to a new Excel worksheet, placed right after the active
' sheet, and then formats it. SaveInExcel writes the header texts into row 1 cell by cell. It
' copies the grid body through the clipboard as Unicode text and pastes it from A2 down. It then
' bolds and centres the header, freezes the panes below it, caps wide columns and right-aligns and
' comma-styles numeric columns. Nearly every step works on Excel's ActiveSheet or Selection, so
' the order of the Select calls decides what each formatting line affects.
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Security.Cryptography

Partial Public Class Frm_AIAgent4TallyReports
    Inherits Form

    ''' <summary>
    ''' Only the exact two-digit strings "01" to "12" map to a short month name. Any other input
    ''' falls through to the final Return unchanged; for example "1" returns "1", because the
    ''' leading zero is required.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String

        Try

            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If

        Catch ex As Exception

        End Try

        Return Num

    End Function

    ''' <summary>
    ''' Releases the COM wrapper, then forces a collection in Finally whether the release succeeded
    ''' or threw. Setting obj to Nothing clears only this ByVal parameter, not the caller's
    ''' variable.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)

        Try

            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing

        Catch ex As Exception
            obj = Nothing

        Finally

            GC.Collect()

        End Try

    End Sub

    Private Sub SaveInExcel()
        Dim rowIndex1 As Integer
        Dim ColumnNumbers As New ArrayList

        ' Empty grid: this branch alone ends the progress bar and turns ScreenUpdating back on, so
        ' the caller is expected to have turned it off.
        If DGV_Display.RowCount = 0 Then
            EndProgressBar()
            System.Windows.Forms.MessageBox.Show("No Records meet the Criteria. Please verify whether Ledgernames contains extra spaces & If there remove from ledgernames in tally.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            ' The first Add argument (Before) is omitted and After is the current active sheet, so
            ' the new sheet is inserted directly after it and becomes the active sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            ' If the rename fails, for example because the name is already used by another sheet,
            ' the error is swallowed and the sheet keeps Excel's default name.
            Try
                Dim SheetNme As String = ListOfSheetNames(SheetName2Display)
                Globals.ThisAddIn.Application.ActiveSheet.Name = SheetNme
            Catch ex As Exception
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' Excel cells are 1-based, so grid column 0 goes to A1, column 1 to B1, and so on.
            For rowIndex1 = 0 To (DGV_Display.Columns.Count - 1)
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, rowIndex1 + 1) = DGV_Display.Columns(rowIndex1).HeaderText.ToString
            Next

            Try
                ' Records the zero-based indexes of columns whose Tag is "N", "c" or "D". The
                ' comparison is case-sensitive, and these indexes drive the right alignment and
                ' Comma style applied further down.
                For Each col As DataGridViewColumn In DGV_Display.Columns
                    If col.Tag = "N" Or col.Tag = "c" Or col.Tag = "D" Then
                        ColumnNumbers.Add(col.Index)
                    End If
                Next
            Catch ex As Exception
            End Try

            'Never Check Zero/Blank Cells
            'Format Entire Report Cell Alignment & Font
            Dim WorkingSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
            Dim missingValue As Object = System.Reflection.Missing.Value
            Dim TempSheet As Object = WorkingSheet
            TempSheet.Range("A1", missingValue).EntireRow.Font.Bold = True

            ' Headers are already in row 1, so the copy leaves them out. Any text the user had on
            ' the clipboard is overwritten here and cleared after the paste.
            DGV_Display.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            DGV_Display.SelectAll()
            Dim dataObj As String = TryCast(DGV_Display.GetClipboardContent.GetData(DataFormats.UnicodeText), String)
            Clipboard.SetText(dataObj, TextDataFormat.UnicodeText)
            ' The paste target runs from A2 to the last grid column and row RowCount + 1. For
            ' example, 5 columns and 10 rows give A2:E11.
            TempSheet.Range(("A2:" & ConvertToLetter(DGV_Display.ColumnCount) & (DGV_Display.RowCount + 1)), missingValue).Select()
            TempSheet.Paste()
            ' Clear Clipboard and Excel selection. 
            Clipboard.Clear()
            TempSheet = Nothing
            ' From here on the sheet is reached only through ActiveSheet, not through the released
            ' reference.
            releaseObject1(WorkingSheet)

            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

            ' With row 2 selected, FreezePanes locks the rows above it, so the header row stays
            ' visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

            ' Autofit has already run, so each width reflects its content. Any column wider than
            ' 80 is capped at 80 and wrapped, so long text grows downward instead of sideways.
            For i = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1).select
            Next

            ' Columns A, D, E and F are right-aligned whatever their tags are. Because this runs
            ' after the earlier left alignment, column A ends up right-aligned. Failures are
            ' ignored.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Globals.ThisAddIn.Application.Selection.entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 4).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 5).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Globals.ThisAddIn.Application.Cells(1, 6).entirecolumn.select
                Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Globals.ThisAddIn.Application.Cells(1, 1).select
            Catch ex As Exception
            End Try

            Try
                ' Turns each stored zero-based grid index into a 1-based sheet column; for
                ' example, grid index 3 becomes column D, which is then right-aligned and given
                ' the Comma style.
                For columni As Integer = 0 To (ColumnNumbers.Count - 1) Step 1
                    Globals.ThisAddIn.Application.ActiveSheet.columns(ColumnNumbers.Item(columni) + 1).select
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Next
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

            Catch ex As Exception
            End Try

            ' Columns E and F always get the Comma style, even when their grid columns carry no
            ' numeric tag.
            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:F").EntireColumn.Select
            Globals.ThisAddIn.Application.Selection.Style = "Comma"
            ' Leaves the selection on A1 so the user starts at the top of the report.
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        End If
    End Sub
End Class
