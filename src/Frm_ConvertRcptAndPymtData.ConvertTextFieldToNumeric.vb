' Builds a cleaned, numeric working copy of the active worksheet: the sheet is duplicated beside
' itself, renamed, and then changed in place by three passes, each in its own Try so a failure in
' one does not stop the next. The passes run in order: optional deletion of fully empty rows,
' filling blank data cells with 0, and per-column heading cleanup with date normalisation. The
' date pass relies on the zero-fill. The copy's name is returned, or an empty string if the copy
' itself failed.
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_ConvertRcptAndPymtData
    Inherits System.Windows.Forms.Form


    Protected Function ConvertTextFieldToNumeric() As String
        Try
            ConvertTextFieldToNumeric = ""
            copySheetName = Nothing

            ActivesheetSheetName = Nothing
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ActivesheetSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Globals.ThisAddIn.Application.ActiveSheet.Select()
            ' Copy with After places the duplicate right after the original and activates it, so
            ' every later ActiveSheet reference works on the copy, not the source.
            Globals.ThisAddIn.Application.ActiveSheet.Copy(After:=Globals.ThisAddIn.Application.ActiveSheet)
            copySheetName = GlobalVariable1.ListOfSheetNames("Services_C")
            ' The return value is set before the rename, so the caller still gets this name if the
            ' rename throws.
            ConvertTextFieldToNumeric = copySheetName
            Globals.ThisAddIn.Application.ActiveSheet.Name = copySheetName


            Try
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                Dim UsRange As Excel.Range
                UsRange = Globals.ThisAddIn.Application.Selection

                If chk_RemoveUnwantedRows.Checked = True Then
                    If UsRange IsNot Nothing Then
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Dim blankRowCount = 0
                        ' Rows are walked from the bottom up because deleting a row shifts the
                        ' rows beneath it upward, and a top-down walk would skip the row that
                        ' moves into the freed slot. A CountA of zero means no cell in the whole
                        ' row has content.
                        Dim cnt As Integer = UsRange.Rows.Count

                        'if row's values are empty, delete
                        For rc As Integer = cnt To 1 Step -1
                            Dim row As Excel.Range
                            row = UsRange.Cells(rc, 1).EntireRow
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(row) = 0 Then
                                blankRowCount = blankRowCount + 1
                                ' The message and two-second pause happen once, on the first blank
                                ' row found, not for each deletion.
                                If blankRowCount = 1 Then
                                    WINCER_PF.processThread.Show("Blank rows are being deleted...Please wait")
                                    System.Threading.Thread.Sleep(2000)
                                End If
                                row.Delete()
                            End If
                        Next
                    End If
                    GlobalVariable1.EndPrb()
                End If
            Catch ex As Exception

            End Try
            '---------------------------------------------------------------------------------------------------------------------------------------------------
            Try
                'Replace blank cells of the datasheet with 0 (zero)
                Dim colCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                ' The loops start at row 2, so the heading row is left alone; any cell that is
                ' empty or whitespace-only gets 0.
                Dim rowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.USedRange.Rows.Count
                For i = 1 To colCount
                    For j = 2 To rowCount
                        If Trim(Globals.ThisAddIn.Application.ActiveSheet.Cells(j, i).Value) = "" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(j, i).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(j, i).Value = 0
                        End If

                    Next
                Next
            Catch ex As Exception

            End Try
            '---------------------------------------------------------------------------------------------------------------------------------------------------

            Try

                'clean up data, make them numeric
                Dim colHead00 As String = Nothing
                Dim rowhead As String = Nothing
                Dim colHead As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim ronHead As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Dim rowhead0 As String = Nothing
                Dim i1 As Integer = 0
                For i = 1 To colHead
                    Try
                        Dim colHeadText As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).value
                        If colHeadText <> vbNullString Then
                            ' Heading characters other than letters, digits, underscore and space
                            ' are removed, e.g. "Txn-Date (Paid)" becomes "TxnDate Paid".
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).value = Regex.Replace(colHeadText, "[^A-Za-z0-9_ ]", "")
                        End If
                    Catch ex As Exception

                    End Try

                    ' Reset so that an empty heading, whose ToString throws, is treated as not
                    ' matching.
                    rowhead0 = ""
                    Try
                        rowhead0 = LCase(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value.ToString)
                        rowhead = LCase(cb_SelectDate.SelectedItem.ToString)
                    Catch ex As Exception

                    End Try

                    Try
                        ' With no date column selected, only headings containing "date" qualify.
                        If rowhead0.Contains("date") Or (Not String.IsNullOrEmpty(rowhead) AndAlso rowhead0.Contains(rowhead)) Then
                            ' Qualifying columns are walked bottom-up, heading row included, so
                            ' row deletions do not disturb rows still to be visited.
                            For y = ronHead To 1 Step -1

                                ' With General format, Value reads back the stored number instead
                                ' of a date, so only cells holding text can contain a slash below.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(y, i).NumberFormat = "General"

                                Try
                                    colHead00 = Globals.ThisAddIn.Application.ActiveSheet.Cells(y, i).Value
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Only in the column whose heading exactly equals the selected
                                    ' date item, rows holding "0", such as blanks zero-filled
                                    ' earlier, are deleted.
                                    If rowhead0 = LCase(cb_SelectDate.SelectedItem.ToString) Then
                                        If colHead00 = "0" Then
                                            Globals.ThisAddIn.Application.ActiveSheet.Rows(y & ":" & y).Select()
                                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                                        End If
                                    End If
                                Catch ex As Exception

                                End Try

                                Try
                                    ' Slash-containing text is parsed with the current culture's
                                    ' date rules and replaced by its OLE Automation serial number;
                                    ' text that fails to parse throws, is caught and stays
                                    ' unchanged. The message appears only for the first such cell
                                    ' overall, since i1 is never reset.
                                    If colHead00.Contains("/") Then
                                        i1 = i1 + 1
                                        If i1 = 1 Then
                                            WINCER_PF.processThread.Show("Invalid Date format is being fixed...Please wait")
                                            System.Threading.Thread.Sleep(2000)
                                        End If
                                        Dim str1 As Double = 0
                                        str1 = Convert.ToDateTime(colHead00).ToOADate
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(y, i).Value = str1
                                    End If

                                Catch ex As Exception

                                End Try

                                Try
                                    If colHead00.Contains("'") Then
                                        Globals.ThisAddIn.Application.ActiveSheet.Cells(y, i).Value = colHead00.Replace("'", "")
                                    End If
                                Catch ex As Exception

                                End Try
                                ' Every visited cell, converted or not, gets this display format,
                                ' so the serial numbers written above show as dates.
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(y, i).NumberFormat = "dd-MM-yyyy"

                            Next

                        End If
                        ' These run once per column for every column, not only for the date
                        ' columns.
                        GlobalVariable1.EndPrb()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Save()
                    Catch ex As Exception

                    End Try

                Next

            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ScreenUpdating = True


        Catch ex As Exception

        End Try

    End Function

End Class
