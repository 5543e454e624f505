' Pulls current-liability ledgers from an ODBC data source into a new Excel worksheet through
' late-bound ADO, then formats the sheet and prunes it. Control runs in one pass: connect, query,
' add and name a sheet, load it through a QueryTable, fix the header row, format, drop rows by
' balance sign, remove the optional columns left unchecked, and replace an empty result with a
' notice. It writes the form-level CurrentSheetName and cDs, and reads the check boxes
' Chk_PrimaryGroup and Chk_Parent. Connection failures return early with a message; a failed load
' is rethrown to the outermost handler.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Math


Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the current-liability sheet. Only ledgers with a closing balance below zero are
    ''' fetched, and rows are then dropped by sign. Columns stay fixed as A Name, B Parent, C
    ''' Primary Group and D Closing Balance until the optional columns are removed.
    ''' </summary>
    Private Sub CurrLiatDrBal()
        Try
            ' cRs and cCnt are ADO COM objects created through CreateObject, so their members are
            ' resolved only at run time.
            Dim cRs As Object = Nothing
            Dim cCnt As Object = Nothing
            Dim sQueryCount As Integer
            Dim QueryTable1 As Excel.QueryTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name is chosen to match the bitness of the host process.
                If IntPtr.Size = 4 Then
                    cCnt = CreateObject("ADODB.Connection")
                    cCnt.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cCnt = CreateObject("ADODB.Connection")
                    cCnt.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed open ends the progress bar, restores screen updating and returns before
                ' any sheet is created.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            sQueryCount = 1
            Try
                cRs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor, and the Open arguments 1 and 3
                ' request a keyset cursor with optimistic locking.
                cRs.CursorLocation = 3

                cRs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Current Liabilities' And $_ClosingBalance < 0", cCnt, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' The connection opened above is closed before the early return, and no sheet has
                ' been added yet.
                cCnt.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add with no arguments inserts a sheet and makes it active, and every later
            ' ActiveSheet reference depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, , , )

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CurrLiabilityWithDrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming throws when the fixed name is already taken, for example on a second
                ' run in the same workbook. The fallback appends the current millisecond (0 to
                ' 999), giving a name such as LL_CurrLiabilityWithDrBal_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CurrLiabilityWithDrBal_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            Try
                ' The QueryTable uses the open recordset as its connection and writes from A1:
                ' field names go in row 1 and records start in row 2. Refresh does the actual
                ' copy.
                QueryTable1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                QueryTable1.Refresh()
            Catch ex As Exception
                ' Both ADO objects are closed, then the exception is rethrown to the outer
                ' handler, which shows its message.
                cRs.Close()
                cCnt.Close()
                Throw
            End Try
            ' After Refresh the data sits in the worksheet, so the connection is no longer needed.
            cCnt.Close()
            cCnt = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The header row is selected from A1 to its last contiguous filled cell, and
                ' dollar signs are stripped from the field names. All four headers are then
                ' written explicitly, so A to D are named the same whatever the source returned.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected before freezing, which keeps the header row in view while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim icount As Integer
                Try
                    ' Column D holds the balances. Its formatting is cosmetic, so a failure here
                    ' is ignored.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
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

                ' 2. Zero balance - to create exception, Closing Balance flag column will have to be created and mark as TRUE when balance is negative

                icount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Check when only one row is present, In this case need to filter only if it has value other than 0.00

                    If icount = 2 Then
                        ' icount is the used-range row count including the header, so 2 means
                        ' exactly one ledger row. That balance is read as text, and the row is
                        ' kept only when the text has a minus sign: -1500 stays, while 0 or 1500
                        ' is deleted.
                        Dim sValue As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        If sValue.Contains("-") Then
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & icount & ""). _
                                        Select()

                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' With several rows, helper column E is built. R[icount-2] offsets
                            ' from row 2, so the range in E2 ends at D{icount]: for icount 5 the
                            ' offset is 3 and E2 refers to D2:D5. Autofill then extends the
                            ' formula to every data row.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & icount - 2 & "]C[-1]<0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & icount & ""))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & icount & "").Select()
                            ' Pasting values replaces the formulas with fixed TRUE or FALSE
                            ' results before the search.
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:= _
                                False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Try
                                ' Find returns Nothing when no cell reads False, and calling
                                ' Select on Nothing throws. That exception is how the code detects
                                ' that every balance is negative.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:= _
                                    XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, _
                                    SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Catch ex As Exception
                                ' No non-negative balance exists, so only the helper column is
                                ' removed and the row deletion is skipped.
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo SkipRowDelete
                            End Try
                            ' At least one False was found, so the helper column is dropped before
                            ' the rows are pruned below.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()

                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()

                        End Try
                        ' Rows 2 to icount stay selected while field 4 of A1:D{icount} is filtered
                        ' to balances above zero. The selection is then deleted with that filter
                        ' active.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & icount & "").Select()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & icount & "").AutoFilter(Field:=4, _
                                                              Criteria1:=">0", Operator:=XlAutoFilterOperator.xlAnd)

                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    End If
SkipRowDelete:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' ShowAllData clears any remaining filter criteria. It throws when nothing is
                    ' filtered, and the surrounding handler absorbs that.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' C is tested and deleted before B. If B were removed first, Primary Group
                    ' would shift into B and Closing Balance into C, and the C test would delete
                    ' the balances.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try

                Try
                    ' An empty row 2 means no ledger rows survived. A2 to E2 are all tested, so
                    ' the check holds however many columns were removed above.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' The whole grid, header included, is cleared, so the notice in A1 is the
                        ' only content left.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Formatting or pruning errors end here without a message. The sheet keeps
                ' whatever state it had reached, and alerts are turned back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' Rethrown load failures and any other error outside the inner handlers are reported
            ' with the exception text.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub
End Class
