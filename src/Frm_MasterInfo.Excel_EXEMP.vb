' Exports the rows of the Dgv_EXEMP grid to a new worksheet in the active Excel workbook, using
' the add-in's Application object. Excel_EXEMP adds a sheet after the active one and names it
' using GlobalVariable1. It writes the grid headers to row 1, then copies the grid body through
' the Windows clipboard as Unicode text and pastes it from A2. It then formats the sheet: tab
' colour, autofit, alignment, a frozen header row and a column-width cap. An empty grid produces a
' sheet with only a bold "No Record Found" note. getMonthName maps two-digit month strings to
' abbreviations.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Friend WithEvents Dgv_EXEMP As System.Windows.Forms.DataGridView

    Private Sub Excel_EXEMP()
        ' An empty grid gets a placeholder sheet instead of an export.
        If Dgv_EXEMP.RowCount = 0 Then
            Dim xlsheet As Object
            ' The active sheet is passed as the After argument, so the new sheet lands right after
            ' it and becomes the active sheet, which all later ActiveSheet calls depend on.
            xlsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetsName = "EXEMP"

            Try
                ' If the rename throws, the exception is swallowed and the sheet keeps Excel's
                ' default name.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & sheetsName
            Catch ex As Exception

            End Try

            xlsheet.Select()
            Globals.ThisAddIn.Application.Range("A1").Select()
            Globals.ThisAddIn.Application.Selection.Font.Bold = True
            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "No Record Found"
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
            Globals.ThisAddIn.Application.Cells(1, 1).Select

        Else

            Dim xlsheet As Object
            xlsheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.name))
            Dim sheetsName = "EXEMP"

            Try
                Dim ListOfSheet = GlobalVariable1.ListOfSheetNames(sheetsName)
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ListOfSheet
            Catch ex As Exception
                Dim ListOfSheet = GlobalVariable1.ListOfSheetNames(sheetsName)
                ' When the first rename throws, the current millisecond (0 to 999) is appended to
                ' try a different name, e.g. "Mst_" & ListOfSheet & 457.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_" & ListOfSheet & Now.Millisecond
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            Dim i As Integer
            For i = 0 To Dgv_EXEMP.Columns.Count - 1
                ' Grid columns are zero-based while Excel cells are one-based, so grid column 0
                ' goes to cell (1, 1).
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, i + 1) = Dgv_EXEMP.Columns(i).HeaderText.ToString
            Next
            xlsheet = Globals.ThisAddIn.Application.ActiveSheet
            xlsheet.Range("A1").EntireRow.Font.Bold = True

            ' Header text is left out of the copy because row 1 already holds the headers.
            Dgv_EXEMP.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
            Dgv_EXEMP.SelectAll()
            ' The Unicode text holds tab-separated cells with one line per grid row, which Excel
            ' splits back into cells on paste.
            Dim strCopy As String = TryCast(Dgv_EXEMP.GetClipboardContent().GetData(System.Windows.Forms.DataFormats.UnicodeText), String)
            System.Windows.Forms.Clipboard.SetText(strCopy, System.Windows.Forms.TextDataFormat.UnicodeText)
            ' The target starts at A2 below the headers, so its last row is RowCount + 1; for
            ' example, 10 grid rows end at row 11.
            xlsheet.Range("A2:" & GlobalVariable1.ConvertToLetter(Dgv_EXEMP.ColumnCount) & (Dgv_EXEMP.RowCount + 1)).Select()
            xlsheet.Paste()
            System.Windows.Forms.Clipboard.Clear()
            ' From here on, the code reaches the sheet through ActiveSheet instead of xlsheet.
            releaseObject1(xlsheet)
            Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
            Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
            Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
            ' Selecting row 2 before FreezePanes freezes everything above it, so the header row
            ' stays visible while scrolling.
            Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

            Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
            Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

            ' Each used column wider than 80 is clamped to 80 and set to wrap, so long text makes
            ' the row taller instead of widening the column.
            For j = 0 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.columns.count - 1
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.select
                If Globals.ThisAddIn.Application.Selection.ColumnWidth > 80 Then
                    Globals.ThisAddIn.Application.Selection.ColumnWidth = 80
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).entirecolumn.WrapText = True
                End If
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, j + 1).select
            Next
        End If
    End Sub
    ''' <summary>
    ''' Only the exact strings "01" to "12" are matched; any other input, such as "1" or "13", is
    ''' returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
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

End Class
