' Duplicates the active worksheet, renames the copy from the "Services_C" entry of
' GlobalVariable1.ListOfSheetNames, and prepares the copy's data for numeric and date use. It can
' delete fully blank rows, then sets every cell to Text format and fills empty cells below the
' header with 0. In columns that look like dates, it converts slash-separated text to OLE
' Automation date serials, strips apostrophes and applies a dd-MM-yyyy format. Each stage runs in
' its own Try block that swallows errors, so a failing stage still lets later stages run on the
' copy. The function returns the copy's name, or an empty string if an exception occurs before
' that name is assigned.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_ServicesConvertData
    Inherits System.Windows.Forms.Form

    Protected Function ConvertTextFieldToNumeric() As String
        Dim Str_AccountNo As String = ""

        Try
            copySheetName = Nothing

            ActivesheetSheetName = Nothing
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ActivesheetSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            Globals.ThisAddIn.Application.ActiveSheet.Select ' select worksheet
            ' Copying with After places the duplicate right after the original and makes it the
            ' active sheet, so every later ActiveSheet reference works on the copy, never on the
            ' source.
            Globals.ThisAddIn.Application.ActiveSheet.Copy(After:=Globals.ThisAddIn.Application.ActiveSheet) ' copy worksheet
            copySheetName = GlobalVariable1.ListOfSheetNames("Services_C")
            Str_AccountNo = copySheetName
            Globals.ThisAddIn.Application.ActiveSheet.Name = copySheetName

            Try

                'Select Used Range that has data
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()


                'Remove Unwanted Rows
                Dim selectedrange As Excel.Range
                Dim CellRange As Excel.Range
                selectedrange = Globals.ThisAddIn.Application.Selection

                If chk_RemoveUnwantedRows.Checked = True Then

                    If selectedrange IsNot Nothing Then
                        '--- Code for immediate speed gain
                        Globals.ThisAddIn.Application.ScreenUpdating = False

                        Dim blankCounter As Integer = 0
                        ' Walking from the last row up keeps the remaining indexes valid after
                        ' each deletion; if rows 3 and 4 were blank, deleting row 3 while counting
                        ' upward would slide row 4 into index 3 and skip it.
                        For count As Integer = selectedrange.Rows.Count To 1 Step -1
                            CellRange = selectedrange.Cells(count, 1).EntireRow
                            ' CountA over the entire row returns 0 only when no cell in that row
                            ' holds anything, so a row with a value outside the used range is
                            ' kept.
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(CellRange) = 0 Then
                                blankCounter = blankCounter + 1
                                ' The wait message and its two-second pause happen once, on the
                                ' first blank row found, not once per deletion.
                                If blankCounter = 1 Then
                                    WINCER_PF.processThread.Show("Blank rows are being deleted...Please wait")
                                    Threading.Thread.Sleep(2000)
                                End If

                                CellRange.Delete()
                            End If
                        Next
                    End If

                    ' EndPrb runs whenever the option is checked, even when no blank row was
                    ' found.
                    Call GlobalVariable1.EndPrb()
                End If


                'Set the Cell Type to text

            Catch ex As Exception

            End Try


            Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                ' Every cell is switched to Text format before blank cells are filled; date
                ' columns are later reset to General cell by cell.
                Globals.ThisAddIn.Application.Selection.NumberFormat = "@"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").select
            Catch ex As Exception

            End Try

            Try
                Dim colCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim rowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.USedRange.Rows.Count

                For i As Integer = 1 To colCount
                    ' Row 1 is treated as the header and left alone; a cell holding only spaces,
                    ' for example, trims to "" and is set to 0.
                    For j As Integer = 2 To rowCount

                        If Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(j, i).Value) = "" Or _
                               Globals.ThisAddIn.Application.ActiveSheet.Cells(j, i).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(j, i).Value = 0
                        End If

                    Next

                Next
            Catch ex As Exception

            End Try

            'Copy and replace the sheet name and convert the column to Text
            Try

                Dim columnName As String = Nothing
                Dim columnValue As String = Nothing
                Dim columnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                Dim rowsCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim value As String = Nothing

                Dim processCounter As Integer = 0

                For index As Integer = 1 To columnCount

                    columnName = ""
                    Try
                        ' If reading either value throws, columnName stays "" and columnValue
                        ' keeps whatever it held for the previous column.
                        columnName = LCase(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, index).Value.ToString())
                        columnValue = LCase(cb_SelectJVDate.SelectedItem.ToString())
                    Catch ex As Exception

                    End Try

                    Try
                        ' The empty check is needed because Contains("") is true for any string,
                        ' so an empty selection would otherwise match every column; a header such
                        ' as "Posting Date" qualifies through the first test alone.
                        If columnName.Contains("date") Or (Not String.IsNullOrEmpty(columnValue) AndAlso columnName.Contains(columnValue)) Then

                            ' Bottom-up order means a row deleted below leaves the rows still to
                            ' be visited at their original indexes; row 1 is included, so the
                            ' header is reformatted too.
                            For rowIndex As Integer = rowsCount To 1 Step -1
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, index).NumberFormat = "General"
                                Try
                                    value = Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, index).Value()
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Only in the column matching the selected item, rows whose
                                    ' value reads "0" are deleted; a cell filled with 0 earlier
                                    ' converts to the string "0" and is removed here.
                                    If columnName = LCase(cb_SelectJVDate.SelectedItem.ToString()) Then
                                        If value = "0" Then
                                            Globals.ThisAddIn.Application.ActiveSheet.Rows(rowIndex & ":" & rowIndex).Select
                                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try
                                Try
                                    ' The text is parsed with Convert.ToDateTime and written back
                                    ' as a serial number; for example, 1 January 2020 becomes
                                    ' 43831.
                                    If value.Contains("/") Then
                                        processCounter = processCounter + 1
                                        If processCounter = 1 Then
                                            WINCER_PF.processThread.Show("Invalid Date format is being fixed...Please wait")
                                            Threading.Thread.Sleep(2000)
                                        End If

                                        Dim d As Double = 0.0
                                        d = Convert.ToDateTime(value).ToOADate()
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, index).Value = d
                                    End If
                                Catch ex As Exception

                                End Try

                                Try
                                    If value.Contains("'") Then

                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, index).Value = value.Replace("'", "")
                                    End If
                                Catch ex As Exception

                                End Try

                                Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, index).NumberFormat = "dd-MM-yyyy"
                            Next
                        End If
                        ' EndPrb and the workbook save run after every column, not only date
                        ' columns, so the workbook is saved once per column.
                        Call GlobalVariable1.EndPrb()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try


            ' This line is reached only if no exception escapes to the outer handler.
            Globals.ThisAddIn.Application.ScreenUpdating = True


        Catch ex As Exception

        End Try

        Return Str_AccountNo
    End Function


    ''' <summary>
    ''' Checking the option shows the browse group, enables the tabs, hides the delete-rows button
    ''' and reloads the column details, while unchecking it changes nothing.
    ''' </summary>
    Private Sub rb_Activesheet_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Activesheet.CheckedChanged
        If (rb_Activesheet.Checked = True) Then
            grp_BrowseData.Visible = True
            TabControl1.Enabled = True
            btn_DeleteUnwantedRows.Visible = False
            loadcolumndetails()
        End If

    End Sub

End Class
