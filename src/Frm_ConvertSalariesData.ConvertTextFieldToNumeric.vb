' Makes a working copy of the active Excel sheet for salary data conversion, and sets up the form
' when the active sheet is chosen as the source. ConvertTextFieldToNumeric clones the active sheet
' and renames the clone. It can then remove fully blank rows, fills empty data cells with 0, and,
' unless RB_Date is checked, turns slash-written dates in date-like columns into Excel serial
' numbers before saving. Each stage has its own Try block that swallows errors, so a failing stage
' still lets later stages run on the clone. The clone's name is returned, and the form fields
' copySheetName and ActivesheetSheetName are reset and set here for other code to use.
Imports System.Math
Imports System.Threading
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Imports WINCER_Tab.CustomTabControl


Partial Public Class Frm_ConvertSalariesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the clone's name, or an empty string if the work fails before the clone is named.
    ''' </summary>
    Protected Function ConvertTextFieldToNumeric() As String
        ConvertTextFieldToNumeric = ""

        Try

            ' Both names are cleared first so a failed run cannot leave values from an earlier
            ' call.
            copySheetName = Nothing 'reset the cloned sheet name
            ActivesheetSheetName = Nothing
            Globals.ThisAddIn.Application.ScreenUpdating = False
            ' Turning alerts off stops Excel prompts from halting the row deletes and the save
            ' that follow.
            Globals.ThisAddIn.Application.DisplayAlerts = False



            ActivesheetSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name 'get current sheet name
            Globals.ThisAddIn.Application.ActiveSheet.Select() 'select current sheet
            ' Excel makes the new copy the active sheet, so every later ActiveSheet reference
            ' works on the clone and the original sheet is left as it was.
            Globals.ThisAddIn.Application.ActiveSheet.Copy(After:=Globals.ThisAddIn.Application.ActiveSheet) 'copy the sheet and place the clone after it
            '---------delete blank rows------------------
            copySheetName = GlobalVariable1.ListOfSheetNames("Sales_C")
            ' The return value is set before the rename, so the caller still gets the name if the
            ' rename or a later step throws.
            ConvertTextFieldToNumeric = copySheetName
            Globals.ThisAddIn.Application.ActiveSheet.Name = copySheetName 'rename the clone
            Try
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                Dim selection As Range
                selection = Globals.ThisAddIn.Application.Selection
                If chk_RemoveUnwantedRows.Checked = True Then
                    If selection IsNot Nothing Then
                        ' Turn off screen updating to improve performance
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        ' j counts blank rows so the wait message and the 2-second pause happen
                        ' only on the first blank row.
                        Dim j As Integer = 0
                        ' Loop through the selected row and delete empty entire row
                        For index As Integer = selection.Rows.Count To 1 Step -1

                            ' Get the current row object based on its index
                            Dim currentrow As Range = selection.Cells(index, 1).EntireRow

                            'Check if all cells in the entire row are blank
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(currentrow) = 0 Then
                                j = j + 1
                                If j = 1 Then
                                    processThread.Show("Blank rows are being deleted...Please wait")
                                    System.Threading.Thread.Sleep(2000)
                                End If
                                ' Rows are walked from last to first because a delete shifts the
                                ' rows below it up. For example, with 5 rows and row 3 blank, rows
                                ' 4 and 5 move up, but the loop goes on to row 2, whose index is
                                ' unchanged.
                                currentrow.Delete()

                            End If

                        Next
                    End If
                    ' EndPrb is called only when row removal was requested.
                    Call GlobalVariable1.EndPrb()
                End If
            Catch ex As Exception
            End Try
            '---------fill all blank cells below the header row with 0---------

            Try
                ' The counts are read after the deletions, so the zero-fill covers the shrunken
                ' range. Row 1 is skipped as the header.
                Dim ColoumnCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.USedRange.Rows.Count
                For colum As Integer = 1 To ColoumnCount
                    For i As Integer = 2 To RowCount 'starts from row 2
                        ' Cells holding only spaces count as empty too. Blank cells in the
                        ' selected date column become 0 here, and the date stage below then
                        ' deletes those rows.
                        If Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(i, colum).Value) = "" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(i, colum).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(i, colum).Value = 0 'loop through all the file and if any cell is blank it will be 0 filled
                        End If
                    Next
                Next
            Catch exr As Exception
            End Try

            Try
                If Not RB_Date.Checked Then 'if date radio button not checked
                    '--------get date column numbers-----------
                    '---------In Excel file convert all the text_Date field to numeric field---------
                    Dim headerText As String = Nothing
                    Dim ColValue As String = Nothing

                    Dim iColNum As Integer

                    iColNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim iRowNum As Integer
                    iRowNum = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Dim datavalue As String = Nothing 'Cell contents
                    ' j is declared outside the column loop, so the date-fix message shows at most
                    ' once per run.
                    Dim j As Integer = 0

                    ' Loop through all columns
                    For colNumber = 1 To iColNum
                        ' If the row-1 cell is empty, the ToString call below throws, headerText
                        ' stays "" and ColValue keeps the previous column's value. An empty header
                        ' matches neither test, so that column is skipped.
                        headerText = ""
                        Try
                            Const rowIndex As Integer = 1
                            headerText = LCase(Globals.ThisAddIn.Application.ActiveSheet.Cells(rowIndex, colNumber).Value.ToString())
                            ColValue = LCase(cb_SelectDate.SelectedItem.ToString())


                        Catch ex As Exception
                        End Try
                        Try
                            ' A column counts as a date column when its lowercased header contains
                            ' "date" or contains the lowercased combo-box text. For example, a
                            ' header of "Joining Date" matches by the first test alone.
                            If headerText.Contains("date") Or (Not String.IsNullOrEmpty(ColValue) AndAlso headerText.Contains(ColValue)) Then
                                ' The loop runs bottom-up so the row deletes below do not skip
                                ' rows. Row 1, the header, is included.
                                For rowNumber = iRowNum To 1 Step -1

                                    ' General format is set first so the read below gets the
                                    ' stored number rather than a date value.
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(rowNumber, colNumber).NumberFormat = "General"
                                    Try
                                        ' If this read fails, datavalue keeps the previous row's
                                        ' text.
                                        datavalue = Globals.ThisAddIn.Application.ActiveSheet.Cells(rowNumber, colNumber).Value
                                    Catch ex As Exception
                                    End Try

                                    Try
                                        ' Deleting a row needs the header to equal the combo-box
                                        ' text exactly, not just contain it. A "0" in that column,
                                        ' including one written by the zero-fill, removes the
                                        ' whole row.
                                        If headerText = LCase(cb_SelectDate.SelectedItem.ToString()) Then
                                            If datavalue = "0" Then
                                                Globals.ThisAddIn.Application.ActiveSheet.Rows(rowNumber & ":" & rowNumber).Select() 'Select the row
                                                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp) 'Delete the Selected row
                                            End If

                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try


                                        ' Text with "/" is parsed by Convert.ToDateTime using the
                                        ' current culture and stored as an OLE Automation serial.
                                        ' For example, text that parses to 1 January 2000 becomes
                                        ' 36526. Text that fails to parse throws, the error is
                                        ' swallowed, and the cell stays as text.
                                        If datavalue.Contains("/") Then
                                            j = j + 1
                                            If j = 1 Then

                                                processThread.Show("Invalid Date format is being fixed...Please wait")
                                                System.Threading.Thread.Sleep(2000)
                                            End If
                                            Dim dateValue As Double = 0
                                            dateValue = Convert.ToDateTime(datavalue).ToOADate()

                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowNumber, colNumber).Value = dateValue

                                        End If
                                    Catch ex As Exception
                                    End Try
                                    Try

                                        ' This works from the text read at the start of the row,
                                        ' so the cell is rewritten as that text without
                                        ' apostrophes.
                                        If datavalue.Contains("'") Then

                                            Globals.ThisAddIn.Application.ActiveSheet.Cells(rowNumber, colNumber).Value = datavalue.Replace("'", "")

                                        End If

                                    Catch ex As Exception
                                    End Try

                                    ' Every visited cell, the header included, gets a
                                    ' day-month-year display, so the serials written above show as
                                    ' dates.
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(rowNumber, colNumber).NumberFormat = "dd-MM-yyyy"



                                Next

                            End If
                            ' EndPrb runs once per column, whether or not the column matched.
                            Call GlobalVariable1.EndPrb()
                        Catch ex As Exception
                        End Try
                    Next colNumber

                End If
                ' The workbook is saved even when RB_Date is checked and no dates were changed.
                Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                '--------------------------------------------------------------------------
            Catch ex As Exception
            End Try

            ' Screen updating is turned back on only if the outer Try reaches this line.
            Globals.ThisAddIn.Application.ScreenUpdating = True


        Catch ex As Exception

        End Try
        Return ConvertTextFieldToNumeric
    End Function

    ''' <summary>
    ''' Choosing the active sheet as the source hides the browse group and the delete button,
    ''' enables the tabs and reloads the column details. Unchecking does nothing here.
    ''' </summary>
    Private Sub rb_Activesheet_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Activesheet.CheckedChanged
        If rb_Activesheet.Checked = True Then
            Me.grp_BrowseData.Visible = False

            Me.TabControl1.Enabled = True
            Me.btn_DeleteUnwantedRows.Visible = False
            loadcolumndetails()
        End If
    End Sub

End Class
