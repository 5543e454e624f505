' Makes a working copy of the active worksheet, cleans it and returns the name given to the copy.
' Worksheet.Copy with After activates the new sheet, so every later ActiveSheet call edits the
' copy and the original sheet is left as it was. The copy is optionally cleared of blank rows, and
' empty cells below the header are filled with 0. Then date-like columns are converted from text
' to real dates and formatted. Each stage has its own Try, so a failure ends only that stage and
' the next stage still runs. Progress messages go through processThread.Show and are closed by
' EndPrb.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Data
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Threading
Imports System.Threading.Thread
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.SqlClient
Imports System.Windows.Forms.Ribbon35
Imports Microsoft.VisualBasic
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Drawing.Imaging
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Security.Principal
Imports System.IO.Compression
Imports PRISAREX_Tab
Imports CustomCellStyles
Imports PRISAREX_GRD
Imports PRISAREX_PF
Imports Mixpanel
Imports Microsoft.Office.Interop.Excel.XlItemType

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the sheet name looked up for the "sales" or "purchasereturn" case, or an empty
    ''' string if a failure happens before that name is assigned.
    ''' </summary>
    Protected Function ConvertTextFieldToNumeric() As String
        Dim returnValue As String = ""
        Try
            copySheetName = Nothing
            ActivesheetSheetName = Nothing
            ' Turning off screen updating and alerts keeps Excel from redrawing on each cell edit
            ' and from showing prompts during deletes and saves.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            ActivesheetSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveSheet.Select()
            ' The copy becomes the active sheet, and the rename below applies to it.
            Globals.ThisAddIn.Application.ActiveSheet.Copy(After:=Globals.ThisAddIn.Application.ActiveSheet)
            If CheckReturnvalue = "sales" Then
                copySheetName = ListOfSheetNames("Sales_C")
            ElseIf CheckReturnvalue = "purchasereturn" Then
                copySheetName = ListOfSheetNames("PurchaseReturn_C")
            End If
            returnValue = copySheetName
            Globals.ThisAddIn.Application.ActiveSheet.Name = copySheetName
            Try
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                Dim SelectedRange_2 As Excel.Range = Globals.ThisAddIn.Application.Selection
                If chk_RemoveUnwantedRows.Checked Then
                    If SelectedRange_2 IsNot Nothing Then
                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        Dim counter As Integer = 0
                        Dim rowEndIndex As Integer = SelectedRange_2.Rows.Count

                        ' Rows are walked bottom-up because deleting a row shifts the rows under
                        ' it upward, and only the rows already visited move.
                        For i As Integer = rowEndIndex To 1 Step -1
                            Dim row As Excel.Range = SelectedRange_2.Cells(i, 1).EntireRow
                            ' CountA of zero means the whole row has no values, so the entire
                            ' sheet row is deleted, not just the cell in the used range.
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(row) = 0 Then
                                counter = counter + 1
                                ' The message is shown once, on the first blank row, followed by a
                                ' two-second pause.
                                If counter = 1 Then
                                    processThread.Show("Blank rows are being deleted...Please wait")
                                    System.Threading.Thread.Sleep(2000)
                                End If
                                row.Delete()
                            End If
                        Next
                    End If
                    EndPrb()
                End If
            Catch ex As Exception

            End Try


            Try
                ' Sizes are read again because the deletions above may have shrunk the used range.
                Dim columnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim rowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.USedRange.Rows.Count

                For col As Integer = 1 To columnCount
                    ' Starts at row 2 so the header row is never filled with 0.
                    For rowIndex As Integer = 2 To rowCount

                        ' A blank or whitespace-only cell becomes 0; a cell at row 5, column 3
                        ' holding only spaces ends up as the number 0.
                        If Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, col).Value) = "" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, col).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, col).Value = 0
                        End If
                    Next
                Next

            Catch ex As Exception

            End Try
            'Convert all text field to number field which is number-------------------------------------'
            Try
                Dim CurrentDateColumn As String = Nothing
                Dim ColumnStr1 As String = Nothing

                Dim columnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim rowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Dim DateColumnText As String = Nothing
                Dim counter As Integer = 0
                For j As Integer = 1 To columnCount
                    ColumnStr1 = ""
                    Try
                        ' An empty header makes ToString fail, which leaves ColumnStr1 as "" for
                        ' this column.
                        ColumnStr1 = LCase(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value.ToString)
                        CurrentDateColumn = LCase(Me.cb_SelectDate.SelectedItem.ToString)
                    Catch ex As Exception

                    End Try
                    Try
                        ' A column counts as a date column if its header contains "date" or
                        ' contains the date column chosen in cb_SelectDate.
                        If ColumnStr1.Contains("date") Or ColumnStr1.Contains(CurrentDateColumn) Then

                            ' Bottom-up again, because rows may be deleted inside this loop; row 1
                            ' (the header) is also visited.
                            For s As Integer = rowCount To 1 Step -1

                                ' Text-formatted cells are reset to General so that the value
                                ' written back is stored as a number rather than as text.
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(s, j).NumberFormat = "@" Then
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(s, j).NumberFormat = "General"
                                End If
                                Try
                                    DateColumnText = Globals.ThisAddIn.Application.ActiveSheet.Cells(s, j).Value
                                Catch ex As Exception

                                End Try
                                Try
                                    If ColumnStr1 = LCase(Me.cb_SelectDate.SelectedItem.ToString) Then
                                        ' In the chosen date column, a cell reads as "0" when it
                                        ' was blank and the stage above filled it, so the whole
                                        ' row is removed.
                                        If DateColumnText = "0" Then
                                            Globals.ThisAddIn.Application.ActiveSheet.Rows(s & ":" & s).Select()
                                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    If DateColumnText.Contains("/") Then
                                        '---------------------------Progress bar Start'-----------------------------'
                                        counter = counter + 1
                                        If counter = 1 Then
                                            processThread.Show("Invalid Date format is being fixed...Please wait")
                                            System.Threading.Thread.Sleep(2000)
                                        End If
                                        '----------------------Progress Bar End'----------------------'
                                        Dim dateValue As Double = 0
                                        ' Text with a slash is parsed by Convert.ToDateTime, which
                                        ' follows the current culture, and stored as an OLE
                                        ' Automation serial number. Text that cannot be parsed
                                        ' throws, and the cell keeps its text.
                                        dateValue = Convert.ToDateTime(DateColumnText).ToOADate
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(s, j).Value = dateValue
                                    End If

                                Catch ex As Exception

                                End Try

                                Try
                                    ' A leading apostrophe that Excel kept as cell text is
                                    ' stripped so the value is no longer literal text.
                                    If DateColumnText.Contains("'") Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(s, j).Value = DateColumnText.Replace("'", "")
                                    End If
                                Catch ex As Exception

                                End Try
                                ' Every visited cell in the column gets this format, the header
                                ' cell included.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(s, j).NumberFormat = "dd-MM-yyyy"
                            Next
                        End If
                        ' Runs after every column, date column or not, so the progress message is
                        ' closed and the workbook is saved column by column.
                        EndPrb()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Catch ex As Exception

                    End Try
                Next

            Catch ex As Exception

            End Try


            ' Screen updating is turned back on only when the steps above reach this line without
            ' leaving the outer Try.
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception

        End Try
        Return returnValue
    End Function

End Class
