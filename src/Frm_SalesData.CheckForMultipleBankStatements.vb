' Converts several bank statement sheets in one pass. It reads the header row of the active
' worksheet, then looks for the same headers on the other worksheets, or in the worksheets of the
' workbooks, that the user selected, and converts each sheet whose header row matches. The header
' names gathered from row 1 are held in RowValues and drive both steps: the search uses the first
' header, and the match test requires every non-empty header cell to be one of them. Matching
' sheets go through optional empty-row removal and then convertData_Multiple, and only after every
' selected item is processed is datatab loaded into the grid. Each step works on Excel's
' ActiveSheet and ActiveWorkbook, so the method activates sheets and workbooks as it goes and
' leaves the last one it activated active.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_SalesData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the reference headers, then picks worksheet or workbook mode from
    ''' GlobalVariable1.MultipleType and walks GlobalVariable1.ListOfSelectedItems in list order.
    ''' Any other MultipleType value only reads headers and resets the progress bar.
    ''' </summary>
    Protected Sub CheckForMultipleBankStatements()

        ' Any error not caught inside ends the whole run at the Catch below, which shows it; items
        ' after the failing sheet are not converted and the grid is not loaded.
        Try
            ' The used-column count of the sheet active at entry bounds the header scan below;
            ' that sheet is the reference statement.
            Dim LastColumn As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            Dim LastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
            ' The reference sheet's headers are expected in row 1, and this same row is passed on
            ' when the reference sheet itself is converted.
            Dim rowVal As Integer = 1
            Dim FirstHeaderColumn As Integer = 0

            For i = 1 To LastColumn
                Try
                    ' A blank cell has a Value of Nothing, so ToString throws and the Catch skips
                    ' it, and only non-empty headers are appended, in column order. Example: with
                    ' A1 empty, B1 "Date" and C1 "Amount", Date and then Amount are added and
                    ' FirstHeaderColumn becomes 2.
                    RowValues.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(rowVal, i).Value.ToString)
                    ' Set once, from the first non-empty header cell.
                    If FirstHeaderColumn = 0 Then FirstHeaderColumn = i
                Catch ex As Exception
                End Try
            Next

            ' Visual Basic's implicit conversion turns the string into the integer 0.
            ProgressBar1.Value = "0"
            ' Starting count for the per-workbook progress steps below.
            pintMultiple = 4

            If GlobalVariable1.MultipleType = "Worksheet" Then

                'Check if current worksheet is in the selection list, ifnot activate next worksheet.
                For x As Integer = 0 To GlobalVariable1.ListOfSelectedItems.Count - 1
                    ' The sheet that is already active is the one the headers were read from.
                    ' It is not searched for headers but converted from its header row and
                    ' first header column.
                    If Globals.ThisAddIn.Application.ActiveSheet.Name <> GlobalVariable1.ListOfSelectedItems(x).ToString Then
                        ' Activating a sheet changes ActiveSheet, so later names are compared
                        ' against it, not against the reference sheet. Example: with Sheet1 active
                        ' and the list [Sheet2, Sheet1], Sheet2 is activated and searched, and
                        ' then Sheet1 no longer matches the active sheet, so it is also activated
                        ' and searched rather than converted from row 1.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ListOfSelectedItems(x).ToString).Activate
                        ' The search covers column A only, from A1 down to the last non-empty cell
                        ' reached by moving up from A65536. If column A's last value is in A40,
                        ' the range is A1:A40, so the first header must sit in column A of a
                        ' candidate sheet and the matched column is 1.
                        Dim objRange As Excel.Range =
                       Globals.ThisAddIn.Application.ActiveSheet.Range("A" & "1",
                                                                       Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").
                                                                                         End(Excel.XlDirection.xlUp))
                        ' Matches the whole cell value exactly. If nothing matches, Find returns
                        ' Nothing and the sheet is skipped.
                        Dim FindFirstColumn = objRange.Find(RowValues(0).ToString, , Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, , Excel.XlSearchDirection.xlNext)
                        If FindFirstColumn Is Nothing Then Continue For
                        ' Upper bound of the header check; like LastColumn, it is a count of used
                        ' columns.
                        Dim LastColumnForSelectedWorksheet As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                        Dim FindFirstColumnv = FindFirstColumn.Column
                        Dim FindFirstRow = FindFirstColumn.Row

                        Dim booSearchRowForAllColumns As Boolean = True
                        ' Walks the candidate header row rightwards from the matched cell.
                        ' Example: with reference headers Date, Detail and Amount, a row
                        ' Date|Amount passes, but Date|Detail|Amount|Balance fails because Balance
                        ' is unknown. Order and absent headers do not matter.
                        For j As Integer = FindFirstColumnv To LastColumnForSelectedWorksheet
                            Try
                                Dim ReturnAllCellVal = Globals.ThisAddIn.Application.ActiveSheet.Cells(FindFirstRow, j)

                                ' Empty cells are skipped; any non-empty cell in the header row
                                ' that is not a reference header clears the flag.
                                If RowValues.Contains(ReturnAllCellVal.Value.ToString) = False Then
                                    booSearchRowForAllColumns = False
                                End If
                            Catch ex As Exception

                            End Try
                        Next
                        ' Only a passing sheet is changed or converted; a failing one is left as
                        ' it is and stays active.
                        If booSearchRowForAllColumns = True Then
                            ' Empty-row removal runs before conversion and gets the same header
                            ' row, so conversion sees the sheet as it stands after removal.
                            If chk_RemoveUnwantedRows.Checked = True Then
                                Me.Remove_Empty_Rows_Mulitple(FindFirstRow)
                            End If
                            ' The header row and column found by Find are passed on, so a
                            ' statement whose headers start below row 1 is still converted from
                            ' the right place.
                            Me.convertData_Multiple(FindFirstRow, FindFirstColumnv)

                        End If

                    Else
                        If Me.chk_RemoveUnwantedRows.Checked = True Then
                            Me.Remove_Empty_Rows_Mulitple(rowVal)
                        End If
                        ' The reference sheet is converted from row 1 and from the column of the
                        ' first header read above.
                        Me.convertData_Multiple(rowVal, FirstHeaderColumn)

                    End If
                Next
                'Load data to datagrid view.
                addDataToDataGridView(Me.datatab)
                'Move the progress bar to the end.
                pintMultiple = ProgressBar1.Maximum
                ProgressBar1.Value = (pintMultiple)
                Me.UpdatePBar()
            ElseIf GlobalVariable1.MultipleType = "Workbook" Then


                'Check if current worksheet is in the selection list, ifnot activate next worksheet.
                For x As Integer = 0 To GlobalVariable1.ListOfSelectedItems.Count - 1
                    ' A selected workbook other than the active one is activated by name and all
                    ' of its sheets are checked. The active workbook takes the Else branch, where
                    ' its active sheet is treated as the reference.
                    If Globals.ThisAddIn.Application.ActiveWorkbook.Name <> GlobalVariable1.ListOfSelectedItems(x).ToString Then
                        Globals.ThisAddIn.Application.Workbooks(GlobalVariable1.ListOfSelectedItems(x)).Activate
                        Dim lstWrkBk As New List(Of String)


                        ' If enumerating the sheets fails, the names collected so far are kept and
                        ' processing continues with them.
                        Try

                            For Each Worksheet As Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets

                                ' String.Contains is case-sensitive, so "Bnk_stmt2" is left out
                                ' while "bnk_stmt" is kept.
                                If Worksheet.Name.Contains("Bnk_stmt") = False Then
                                    lstWrkBk.Add(Worksheet.Name)
                                End If
                            Next

                        Catch ex As Exception
                        End Try


                        For x1 As Integer = 0 To lstWrkBk.Count - 1
                            ' In a newly activated workbook, every listed sheet, including the one
                            ' that comes up active, is activated and checked.
                            If Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(lstWrkBk(x1).ToString) IsNot Nothing Then
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(lstWrkBk(x1).ToString).Activate
                                Dim objRange As Excel.Range =
                               Globals.ThisAddIn.Application.ActiveSheet.Range("A" & "1",
                                                                               Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").
                                                                                         End(Excel.XlDirection.xlUp))
                                Dim FindFirstColumn = objRange.Find(RowValues(0).ToString, , Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, , Excel.XlSearchDirection.xlNext)
                                If FindFirstColumn Is Nothing Then Continue For
                                Dim LastColumnForSelectedWorksheet As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                                Dim FindFirstColumnv = FindFirstColumn.Column
                                Dim FindFirstRow = FindFirstColumn.Row

                                Dim booSearchRowForAllColumns As Boolean = True
                                ' Same acceptance test as in worksheet mode: any unknown non-empty
                                ' header cell rejects the sheet.
                                For j As Integer = FindFirstColumnv To LastColumnForSelectedWorksheet
                                    Try
                                        Dim ReturnAllCellVal = Globals.ThisAddIn.Application.ActiveSheet.Cells(FindFirstRow, j)

                                        If RowValues.Contains(ReturnAllCellVal.Value.ToString) = False Then
                                            booSearchRowForAllColumns = False
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                                If booSearchRowForAllColumns = True Then
                                    If chk_RemoveUnwantedRows.Checked = True Then
                                        Me.Remove_Empty_Rows_Mulitple(FindFirstRow)
                                    End If
                                    ' Converted sheets from every workbook are passed through the
                                    ' same convertData_Multiple, one after another, before the
                                    ' grid is loaded once at the end.
                                    Me.convertData_Multiple(FindFirstRow, FindFirstColumnv)

                                End If

                            Else
                            End If
                        Next


                    Else
                        ' Sheet names are rebuilt from the active workbook with the same Bnk_stmt
                        ' filter.
                        Dim lstWrkBk As New List(Of String)


                        Try

                            For Each Worksheet As Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets

                                If Worksheet.Name.Contains("Bnk_stmt") = False Then
                                    lstWrkBk.Add(Worksheet.Name)
                                End If
                            Next

                        Catch ex As Exception
                        End Try


                        For x1 As Integer = 0 To lstWrkBk.Count - 1
                            ' The already-active sheet is the one the headers were read from, so
                            ' it is converted here from its header row and first header column.
                            If Globals.ThisAddIn.Application.ActiveSheet.Name <> lstWrkBk(x1).ToString Then
                                ' As in worksheet mode, ActiveSheet moves with each activation, so
                                ' the reference sheet is converted from row 1 only if it is still
                                ' active when its name comes up.
                                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(lstWrkBk(x1).ToString).Activate
                                Dim objRange As Excel.Range =
                               Globals.ThisAddIn.Application.ActiveSheet.Range("A" & "1",
                                                                               Globals.ThisAddIn.Application.ActiveSheet.Range("A65536").
                                                                                         End(Excel.XlDirection.xlUp))
                                Dim FindFirstColumn = objRange.Find(RowValues(0).ToString, , Excel.XlFindLookIn.xlValues, Excel.XlLookAt.xlWhole, , Excel.XlSearchDirection.xlNext)
                                If FindFirstColumn Is Nothing Then Continue For
                                Dim LastColumnForSelectedWorksheet As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                                Dim FindFirstColumnv = FindFirstColumn.Column
                                Dim FindFirstRow = FindFirstColumn.Row

                                Dim booSearchRowForAllColumns As Boolean = True
                                For j As Integer = FindFirstColumnv To LastColumnForSelectedWorksheet
                                    Try
                                        Dim ReturnAllCellVal = Globals.ThisAddIn.Application.ActiveSheet.Cells(FindFirstRow, j)

                                        If RowValues.Contains(ReturnAllCellVal.Value.ToString) = False Then
                                            booSearchRowForAllColumns = False
                                        End If
                                    Catch ex As Exception

                                    End Try
                                Next
                                If booSearchRowForAllColumns = True Then
                                    If chk_RemoveUnwantedRows.Checked = True Then
                                        Me.Remove_Empty_Rows_Mulitple(FindFirstRow)
                                    End If
                                    Me.convertData_Multiple(FindFirstRow, FindFirstColumnv)

                                End If

                            Else
                                ' Reference sheet path, using row 1 and the first header column
                                ' found on entry.
                                If chk_RemoveUnwantedRows.Checked = True Then
                                    Me.Remove_Empty_Rows_Mulitple(rowVal)
                                End If
                                'Call proceedure toconvert bank statement into funnel format.
                                Me.convertData_Multiple(rowVal, FirstHeaderColumn)
                            End If
                        Next
                    End If
                    ' Progress starts at 4 and goes up by one per selected workbook. Setting Value
                    ' past Maximum throws ArgumentOutOfRangeException, which the outer Catch shows.
                    pintMultiple = pintMultiple + 1
                    ProgressBar1.Value = (pintMultiple)

                    Me.UpdatePBar()
                Next
                'Load data to datagrid view.
                addDataToDataGridView(Me.datatab)
                'Move the progress bar to the end.
                pintMultiple = ProgressBar1.Maximum
                ' The bar is set to Maximum once the grid is loaded, however many items were
                ' processed or skipped.
                ProgressBar1.Value = (pintMultiple)
                Me.UpdatePBar()
            End If


        Catch ex As Exception
            ' Shows only the exception message, under the title "T-CAAT". Sheets and workbooks
            ' activated before the failure stay active.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try



    End Sub

End Class
