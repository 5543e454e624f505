' Two routines edit the Excel selection through the add-in's Globals object. CalculatingSumOfvalue
' selects column E from row 2 to the used row count, then strips leading spaces from each cell's
' text in place. ReversePolarity multiplies every non-empty selected cell by -1, treating
' selections as tall as the used range as whole columns. Both report errors in an information
' message box instead of rethrowing.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Newtonsoft.Json
Partial Public Class Frm_AuditSummarise_Report

    Private Sub CalculatingSumOfvalue()
        Dim sTab As Object
        ' The used-range row count sets the end of the selection; with 10 used rows the range is
        ' E2:E10, nine cells.
        sTab = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.Range("E2:E" & sTab & "").Select() 'Select Entire column.

        Try
            Dim totalNoRows, totalNoColumns As Integer
            Dim activerowno As Integer
            totalNoRows = Globals.ThisAddIn.Application.Selection.Rows.Count
            totalNoColumns = Globals.ThisAddIn.Application.Selection.Columns.Count
            ' 1048576 is the worksheet row limit, so a whole-column selection is cut down to the
            ' used row count.
            If totalNoRows = 1048576 Then
                totalNoRows = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            End If
            activerowno = Globals.ThisAddIn.Application.ActiveCell.Row
            For i As Integer = 1 To totalNoRows Step 1
                For j As Integer = 1 To totalNoColumns Step 1
                    ' When the active cell is in row 1, the loop counter is advanced, so this pass
                    ' handles row 2 and the loop then continues from row 3.
                    If (i = 1 And activerowno = 1) Then
                        i = i + 1
                        Dim val = Globals.ThisAddIn.Application.Selection.Cells(i, j).Value
                        Dim abc As String
                        abc = Globals.ThisAddIn.Application.Selection.Cells(i, j).Value
                        ' In VB a String equals Nothing when it is empty too, so a blank cell ends
                        ' the column loop for this row only; the next row is still processed.
                        If abc = Nothing Then
                            Exit For
                        Else
                            abc = abc.TrimStart(" ")
                            abc = abc.TrimStart("")
                            Globals.ThisAddIn.Application.Selection.Cells(i, j).Value = abc
                        End If
                    Else

                        Dim val = Globals.ThisAddIn.Application.Selection.Cells(i, j).Value
                        Dim abc As String
                        abc = Globals.ThisAddIn.Application.Selection.Cells(i, j).Value
                        If abc = Nothing Then
                            Exit For
                        Else
                            abc = abc.TrimStart(" ")
                            abc = abc.TrimStart("")
                            Globals.ThisAddIn.Application.Selection.Cells(i, j).Value = abc
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any failure here stops the remaining rows, unlike ReversePolarity's per-cell
            ' handling.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub
    Private Sub ReversePolarity()
        Try
            Dim totalNoRows, totalNoColumns As Integer
            totalNoRows = Globals.ThisAddIn.Application.Selection.Rows.Count
            totalNoColumns = Globals.ThisAddIn.Application.Selection.Columns.Count
            ' A selection at least as tall as the used range is treated as whole columns: only
            ' used rows from 2 on are negated, leaving row 1 unchanged.
            If (totalNoRows >= Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()) Then
                Dim totalrow1 As Integer
                Dim totalColumn1 As Integer
                totalrow1 = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                For row = 2 To totalrow1
                    totalColumn1 = totalNoColumns
                    For column = 1 To totalColumn1
                        Dim amount = Globals.ThisAddIn.Application.Selection.Cells(row, column)
                        Try
                            ' A cell holding 250 becomes -250; text that cannot be multiplied
                            ' throws, and the empty Catch skips just that cell.
                            If Globals.ThisAddIn.Application.Selection.Cells(row, column).Value IsNot Nothing Then Globals.ThisAddIn.Application.Selection.Cells(row, column).Value = -1 * Globals.ThisAddIn.Application.Selection.Cells(row, column).Value
                        Catch ex As Exception

                        End Try

                    Next
                Next
            Else
                ' Smaller selections are processed from their own first row, so a header row
                ' inside the selection is included.
                For row = 1 To totalNoRows
                    For column = 1 To totalNoColumns
                        Dim amount = Globals.ThisAddIn.Application.Selection.Cells(row, column)

                        Try
                            If Globals.ThisAddIn.Application.Selection.Cells(row, column).Value IsNot Nothing Then Globals.ThisAddIn.Application.Selection.Cells(row, column).value = -1 * Globals.ThisAddIn.Application.Selection.Cells(row, column).Value
                        Catch ex As Exception

                        End Try

                    Next
                Next
            End If

        Catch ex As Exception
            ' Only errors outside the per-cell Try blocks reach this message, such as failures
            ' reading the selection sizes.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
