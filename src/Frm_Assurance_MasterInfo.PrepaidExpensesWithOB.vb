' Loads Tally ledgers whose primary group or parent is 'Prepaid Expenses' and whose opening
' balance is non-zero into a new Excel worksheet, then relabels, formats, sorts and trims that
' sheet. Control runs in a fixed order: show the progress window, open an ODBC connection, open a
' recordset, add and name a sheet, import through a QueryTable, close the data objects, then
' format. Every formatting step after the import works on ActiveSheet, so the newly added sheet
' must stay active throughout. The class-level GFName, CurrentSheetName and cDs are set here.
Imports EXCEL = Microsoft.Office.Interop.Excel
Imports System.Management

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "I. List of All Ledgers"


    ''' <summary>
    ''' Errors are swallowed at several nesting levels so that none reaches the caller; only the two
    ''' "Tally is not opened" branches return early and skip the final A1 selection.
    ''' </summary>
    Private Sub PrepaidExpensesWithOB()


        Try
            Try
                Try
                    ' The error branches below call EndProgressBar to close this window.
                    WINCER_PF.processThread.Show("Loading Prepaid Expenses With OB Results...Please Wait")

                    Dim QT As EXCEL.QueryTable
                    Dim Conn As Object = Nothing
                    Dim Rs As Object = Nothing
                    Dim err, res As Integer
                    Try
                        'Create ODBC Connection
                        If IntPtr.Size = 4 Then
                            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the
                            ' DSN is chosen to match the bitness of the running process.
                            Conn = CreateObject("ADODB.Connection")
                            Conn.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            Conn = CreateObject("ADODB.Connection")
                            Conn.Open("DSN=TallyODBC64_9000;")
                        End If

                    Catch ex As Exception
                        ' Any failure to create or open the connection is reported as Tally not
                        ' being open.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End Try

                    ' Failures in HttpReplace are ignored here and at its two later calls, so they
                    ' never stop the import.
                    Try
                        'Replace http: to avoid the bug while runing the query in Tally
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    'run the query
                    err = 1
                    Try
                        ' Adding a QueryTable later, Tally rows land in cells; 3 is ADO's
                        ' client-side cursor location, and the Open arguments 1 and 3 are a keyset
                        ' cursor with optimistic locking.
                        Rs = CreateObject("ADODB.Recordset")
                        Rs.CursorLocation = 3

                        'open the report by executing the query
                        Rs.Open("Select $Name,$Parent,$_PrimaryGroup,$OpeningBalance,$_ClosingBalance From ListofAllLedgers Where ($_PrimaryGroup = 'Prepaid Expenses' Or $Parent = 'Prepaid Expenses') And $OpeningBalance <> 0", Conn, 1, 3)

                        Try
                            'Replace http: to avoid the bug while runing the query in Tally
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception

                        ' The connection is already open at this point, so it is closed before the
                        ' early return.
                        If Conn IsNot Nothing Then Conn.Close()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End Try

                    Try
                        'Replace http: to avoid the bug while runing the query in Tally
                        HttpReplace()
                    Catch ex As Exception

                    End Try


                    GFName = "PrepaidExpenses"
                    ' Sheets.Add makes the new sheet the active one, which the QueryTable and
                    ' every later ActiveSheet call depend on.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        ' Excel rejects a sheet name already used in the workbook, so on failure a
                        ' millisecond suffix from 0 to 999 is appended, e.g.
                        ' "LL_PrepaidExpensesWithOB_437"; the longest form is 28 characters,
                        ' within Excel's 31-character limit.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_PrepaidExpensesWithOB"
                        CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_PrepaidExpensesWithOB" & "_" & Now.Millisecond
                        CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try

                    'to import the data on the report into the worksheet created
                    QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    ' Refresh copies the recordset into the sheet starting at A1, with the field
                    ' names in row 1 and one ledger per row from row 2.
                    QT.Refresh()

                    ' The rows now live in the cells, so the recordset and connection are no
                    ' longer needed.
                    Rs.Close()
                    Conn.Close()
                    Conn = Nothing

                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        ' This selects the contiguous header row from A1 rightwards, and the
                        ' Replace strips the "$" prefix that the Tally field names carry.
                        With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(EXCEL.XlDirection.xlToRight))
                            .Select()
                        End With

                        Globals.ThisAddIn.Application.Selection.Replace(what:="$", Replacement:="", lookAt:=EXCEL.XlLookAt.xlPart, SearchOrder:=EXCEL.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        Globals.ThisAddIn.Application.Cells(1, 1).select()
                        ' These labels follow the SELECT field order: Name, Parent, _PrimaryGroup,
                        ' OpeningBalance, _ClosingBalance.
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent Group"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Closing Balance"
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = EXCEL.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = EXCEL.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = EXCEL.XlHAlign.xlHAlignLeft
                        ' Selecting row 2 before setting FreezePanes freezes exactly row 1.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = EXCEL.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = EXCEL.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                        Try
                            ' The two balance columns get the Comma style; a failure here only
                            ' loses the number formatting.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:E").EntireColumn.Select()
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            ' This right-aligns the two balance columns, overriding the left
                            ' alignment that was applied to the whole used range above.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("D2:E2").Select()
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = EXCEL.XlHAlign.xlHAlignRight
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception

                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()


                        Catch ex As Exception

                        End Try
                        FreezeHeaderRow()
                        Try
                            ' If all five cells of row 2 are empty, the query returned no ledgers;
                            ' the whole grid, A1 through XFD1048576, is cleared and replaced by a
                            ' single message in A1.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            Dim column_Str As String = Nothing
                            ' Sorting ascending on column B orders ledgers by parent group; Header
                            ' = xlYes keeps row 1 in place. This runs before the column deletions,
                            ' while B still holds the parent.
                            column_Str = "B"
                            Globals.ThisAddIn.Application.ActiveSheet.Range(column_Str & "2").Select()

                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName & "").QueryTables(1).Sort.SortFields.Clear()
                            ' The sort is applied through the sheet's first QueryTable, which is
                            ' the one added above, looked up by the name stored in
                            ' CurrentSheetName.
                            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName & "").QueryTables(1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(column_Str & "2"), SortOn:=EXCEL.XlSortOn.xlSortOnValues, Order:=EXCEL.XlSortOrder.xlAscending, DataOption:=EXCEL.XlSortDataOption.xlSortNormal)
                            With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName & "").QueryTables(1).Sort
                                .Header = EXCEL.XlYesNoGuess.xlYes
                                .MatchCase = False
                                .Orientation = EXCEL.Constants.xlBoth
                                .SortMethod = EXCEL.XlSortMethod.xlPinYin
                                .Apply()
                            End With

                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.DisplayAlerts = False

                            ' C is removed before B because deleting B first would shift Primary
                            ' Group into B and the second delete would hit the wrong column; with
                            ' both boxes cleared, the result is A Name, B Opening Balance, C
                            ' Closing Balance.
                            If Chk_PrimaryGroup.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                            End If
                            If Chk_Parent.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                            End If

                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Catch ex As Exception

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                        Globals.ThisAddIn.Application.DisplayAlerts = False

                    Catch ex As Exception
                        ' Any failure after the import closes the progress window and turns Excel
                        ' alerts back on.
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    End Try

                Catch ex As Exception
                    ' Catches errors from outside the import-and-format block and still closes the
                    ' progress window.
                    EndProgressBar()

                End Try
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' Runs after every path except the two early returns, leaving A1 selected on whichever
        ' sheet is active.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
    End Sub

#End Region

End Class
