' Worksheet helpers that act on whichever sheet is active in the add-in's Excel instance. They
' format columns by keywords in their row 1 headers, delete wholly empty rows or columns, and
' strip header names down to letters, digits and underscores. A last routine turns the shared
' gCFDate list into a text of date-format expressions. Each Function works straight on the live
' sheet, takes no arguments and returns 0 whatever happens.
Imports Microsoft.Office.Interop

Partial Public Class GlobalVariable1

    Public Shared Function ExcelSheetManualAlignment()
        Dim NoOfColumns As Integer = 0
        Dim ColumnLetter As String
        Dim Val As String

        NoOfColumns = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count


        ' Columns are visited right to left, and i is used as a sheet column number, so each
        ' header is read from row 1 of that column.
        For i = NoOfColumns To 1 Step -1
            ColumnLetter = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(2, i).value) 'Defining the Column Letter as a variable. 
            Val = Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value)
            ' The keyword checks are separate Ifs, so one header can match several of them and the
            ' last matching block wins the alignment. For example, "Total Date" is first set
            ' right-aligned with Comma style and then left-aligned by the Date block, but it keeps
            ' the Comma style.
            If Val.Contains("Count") = True Or Val.Contains("Cnt") = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
            End If
            If Val.Contains("Sum") = True Or Val.Contains("Total") = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlRight
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            End If
            If Val.Contains("Percentage") = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlRight
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
                Globals.ThisAddIn.Application.Selection.Style = "Comma"
            End If
            If Val.Contains("Date") = True Then
                Globals.ThisAddIn.Application.ActiveSheet.Columns(i).Select()
                With Globals.ThisAddIn.Application.Selection
                    .HorizontalAlignment = Excel.Constants.xlLeft
                    .WrapText = False
                    .Orientation = 0
                    .AddIndent = False
                    .IndentLevel = 0
                    .ShrinkToFit = False
                    .ReadingOrder = Excel.Constants.xlContext
                    .MergeCells = False
                End With
            End If
        Next

        ' Selecting A2 moves the selection off the last formatted column.
        Globals.ThisAddIn.Application.Range("A2").Select()
        Return (0)

    End Function

    Public Shared Function RemoveEmptyRows()
        Globals.ThisAddIn.Application.DisplayAlerts() = False
        Globals.ThisAddIn.Application.ScreenUpdating() = False
        ' Any exception jumps to the empty Catch, so work done before it stays on the sheet and
        ' the function still returns 0.
        Try
            Dim TotalRows As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' Deleting from the bottom up keeps the numbers of the rows not yet checked the same.
            ' With empty rows 3 and 4, going top down would delete 3, shift the old row 4 up into
            ' row 3 and never test it.
            For iRow As Long = TotalRows To 1 Step -1
                ' CountA counts non-blank cells, so a row with only formatting still counts as
                ' empty and is deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(iRow)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(iRow).EntireRow.Delete()
                End If
            Next iRow
            ' Autofit runs after the deletions, so widths fit the data that is left.
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
        Catch ex As Exception
        End Try
        Return (0)
    End Function

    Public Shared Function RemoveEmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts() = False
        Globals.ThisAddIn.Application.ScreenUpdating() = False
        Try
            Dim TotalColumns As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' Columns are removed from right to left for the same reason rows are: each deletion
            ' moves the columns to its right one place left.
            For iColumn As Long = TotalColumns To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn).EntireColumn.Delete()
                End If
            Next iColumn
            ' The autofilter is cleared only when one exists and hides rows.
            If Globals.ThisAddIn.Application.ActiveSheet.AutoFilterMode AndAlso Globals.ThisAddIn.Application.ActiveSheet.AutoFilter.FilterMode Then
                Globals.ThisAddIn.Application.ActiveSheet.AutoFilter.ShowAllData()
            End If
            ' Like the row version, this autofits after the deletions and sends any failure to the
            ' empty Catch.
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
        Catch ex As Exception
        End Try
        Return (0)
    End Function

    Public Shared Function HarmoniseColumnName()
        Globals.ThisAddIn.Application.DisplayAlerts() = False
        Globals.ThisAddIn.Application.ScreenUpdating() = False
        Dim strVal As String
        Try
            Dim TotalColumns As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.Columns.count 'Define the total number of column in a table 
            ' The loop runs from 0, so iColumn + 1 gives Excel's 1-based column number.
            For iColumn As Long = 0 To TotalColumns - 1 'Use loop to iterate on each column
                strVal = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iColumn + 1).value 'Define a string value to check each column name
                ' In VB a string compared with Nothing is equal when it is empty, so blank header
                ' cells are left untouched.
                If strVal <> Nothing Then 'If strVal is not empty then remove spaces and special character from column name.
                    ' Every character outside A-Z, a-z, 0-9 and underscore is removed. For
                    ' example, "Unit Price ($)" becomes "UnitPrice".
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, iColumn + 1).value = System.Text.RegularExpressions.Regex.Replace(strVal, "[^A-Za-z0-9_]", "")
                End If
            Next iColumn
            Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Catch ex As Exception
        End Try
        Return (0)
    End Function

    Public Sub Add_DateFormat()
        Dim Cri As String = Nothing
        Try
            ' An empty gCFDate list ends the routine before any text is built.
            If gCFDate.Count = 0 Then Exit Sub
            For i As Integer = 0 To gCFDate.Count - 1
                ' Each name in gCFDate adds one bracketed Format expression that keeps the
                ' column's name as its alias. For the names A and B this gives
                ' "Format([A],'dd/MMM/yyyy') As [A],Format([B],'dd/MMM/yyyy') As [B],".
                Cri = Cri & "Format([" & gCFDate(i) & "],'dd/MMM/yyyy') As [" & gCFDate(i) & "],"
            Next
            ' Only the trailing comma is trimmed, so the text ends with the last alias.
            Cri = Cri.TrimEnd(","c)

        Catch ex As Exception
        End Try
    End Sub
End Class
