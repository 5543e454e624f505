' Two worksheet cleanups for the Excel add-in. Both work through the application's current
' Selection and address cells relative to its top-left corner. CalculatingSumOfvalue selects
' column E from row 2 to the used-range row count, then rewrites each non-empty cell as its text
' with leading white space removed. ReversePolarity negates every non-empty cell of whatever is
' selected, so its target depends on the selection left behind, including the one
' CalculatingSumOfvalue makes. Exceptions are swallowed, so a failure silently stops or skips
' work.
Imports Microsoft.Win32.TaskScheduler
Imports System.Data.OleDb
Imports PRISAREX_Tab.CustomTabControl
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports Mixpanel
Imports RDotNet
Imports System.Security.Cryptography
Imports System.Management
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Deployment

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub CalculatingSumOfvalue()
        'Making efficeint code:
        Dim Initrows As Integer
        'Selecting Column of value:
        Initrows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        ' Starting at row 2 leaves row 1 untouched. With a used range of rows 1 to 100, the
        ' selection is E2:E100, 99 cells, and Selection.Cells(1,1) is E2.
        Globals.ThisAddIn.Application.Range("E2:E" & Initrows & "").Select()

        Try
            Dim RowNew As Integer
            Dim No_of_rows As Integer
            Dim no_of_Colms As Integer
            Dim currentCellValue As String
            Dim PreviousRow As Integer

            No_of_rows = Globals.ThisAddIn.Application.Selection.Rows.Count
            no_of_Colms = Globals.ThisAddIn.Application.Selection.Columns.Count

            ' 1048576 is Excel's row count, meaning a whole column is selected. The loop is then
            ' capped at the used-range row count so it does not walk empty rows.
            If No_of_rows = 1048576 Then
                No_of_rows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            End If
            ' After Select, the active cell is the selection's top-left cell, so PreviousRow is 1
            ' only when the selection starts on row 1.
            PreviousRow = Globals.ThisAddIn.Application.ActiveCell.Row

            For rowsCount As Integer = 1 To No_of_rows
                For colms_count As Integer = 1 To no_of_Colms
                    If rowsCount = 1 And PreviousRow = 1 Then
                        ' Bumping the loop variable moves the work to the selection's second row.
                        ' The outer Next then adds one more, so the following pass starts at row
                        ' 3.
                        rowsCount = rowsCount + 1
                        Dim NegsignValue = Globals.ThisAddIn.Application.Selection.Cells(rowsCount, colms_count).Value
                        If IsNothing(NegsignValue) Then Continue For
                        currentCellValue = NegsignValue.ToString().TrimStart(New Char() {CChar(" ")})
                        ' TrimStart with an empty array strips all leading white space, not only
                        ' spaces. Its result replaces the previous line's.
                        currentCellValue = NegsignValue.ToString().TrimStart(New Char() {})
                        ' The cell receives the trimmed String, not the original typed value.
                        Globals.ThisAddIn.Application.Selection.Cells(rowsCount, colms_count).Value() = currentCellValue
                        NegsignValue = Nothing

                    Else
                        Dim NegsignValue = Globals.ThisAddIn.Application.Selection.Cells(rowsCount, colms_count).Value
                        If IsNothing(NegsignValue) Then Continue For
                        currentCellValue = NegsignValue.ToString().TrimStart(New Char() {CChar(" ")})
                        currentCellValue = NegsignValue.ToString().TrimStart(New Char() {})
                        Globals.ThisAddIn.Application.Selection.Cells(rowsCount, colms_count).Value() = currentCellValue
                        NegsignValue = Nothing
                    End If
                Next
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Negates each non-empty cell in place by multiplying it by -1. A value that cannot be
    ''' multiplied, such as text, throws inside the inner Try and is left unchanged while the loop
    ''' continues.
    ''' </summary>
    Private Sub ReversePolarity()
        Try
            Dim Rows As Integer
            Dim Columns As Integer
            Rows = Globals.ThisAddIn.Application.Selection.Rows.Count
            Columns = Globals.ThisAddIn.Application.Selection.Columns.Count

            ' A selection at least as tall as the used range is treated as full height. For
            ' example, a whole column (1048576 rows) against a 50-row used range processes
            ' selection rows 2 to 50, skipping the first row and the empty rows below.
            If Rows >= Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count Then
                For rowsCount As Integer = 2 To Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    For ColumnsCount As Integer = 1 To Columns
                        Dim Value2 = Globals.ThisAddIn.Application.Selection.Cells(rowsCount, ColumnsCount)
                        Try
                            ' Replacing the Polarity
                            If Not IsNothing(Value2.Value) Then Globals.ThisAddIn.Application.Selection.Cells(rowsCount, ColumnsCount).Value() = -1 * Globals.ThisAddIn.Application.Selection.Cells(rowsCount, ColumnsCount).Value()
                        Catch ex As Exception
                        End Try
                        Value2 = Nothing
                    Next
                Next
            Else
                ' A shorter selection is processed cell by cell, including its first row.
                For rowsCount = 1 To Rows
                    For ColumnsCount = 1 To Columns
                        Dim Value3 = Globals.ThisAddIn.Application.Selection.Cells(rowsCount, ColumnsCount)
                        Try
                            'Replacing the polarity
                            If Not IsNothing(Value3.Value) Then Globals.ThisAddIn.Application.Selection.Cells(rowsCount, ColumnsCount).value() = -1 * Globals.ThisAddIn.Application.Selection.Cells(rowsCount, ColumnsCount).Value()
                        Catch ex As Exception
                        End Try
                        Value3 = Nothing
                    Next
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
