' Pulls every Tally ledger whose primary group is cash-in-hand into a new Excel worksheet and
' formats it for review. Tally is reached through ODBC using late-bound ADODB objects. The
' connection opens first, then a client-side recordset is opened on it, and that recordset feeds a
' QueryTable anchored at A1 of a freshly added sheet. The connection closes once the refresh has
' run. Header cleanup and layout follow, and finally row 2 is tested to swap an empty result for a
' "No Records Found" note.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a review sheet of ledgers whose primary group is cash-in-hand. Errors after the
    ''' connection checks end the run with a message, so a partial sheet can remain. Formatting
    ''' errors are swallowed and the empty-result check at the end still runs.
    ''' </summary>
    Private Sub NegativeBalanceInCashAcs()
        ' Screen updating is set back to True only in the two connection-failure branches below;
        ' DisplayAlerts is set back to True only when formatting throws.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Try
            Dim oResultSet As Object = Nothing
            Try
                Call processThread.Show("Extracting Negative Balance In Cash A/CS...Please Wait")
                Dim oRecordSet As Object = Nothing
                Dim iConfig As Integer
                Dim oQuery As QueryTable
                'Get Tally ODBC Instance

                Try
                    ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit
                    ' process, an 8-byte pointer a 64-bit one. If neither matches, oResultSet
                    ' stays Nothing and the recordset Open below throws into its catch.
                    If IntPtr.Size = 4 Then
                        oResultSet = CreateObject("ADODB.Connection")
                        oResultSet.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        oResultSet = CreateObject("ADODB.Connection")
                        oResultSet.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' No sheet exists yet, so this failure path only cleans up progress and screen
                    ' state, then leaves before any workbook change.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                iConfig = 1

                'Add Resultset
                Try
                    'Below Condition using Primary group name Cash-in-Hand and CashInHand to avoid the WrongPrimary group extracting the data
                    oRecordSet = CreateObject("ADODB.Recordset")
                    ' 3 is the ADO client-side cursor. In the Open call, 1 and 3 are the keyset
                    ' cursor type and the optimistic lock type.
                    oRecordSet.CursorLocation = 3
                    ' The aliases become the column names. Both spellings of the primary group are
                    ' matched, so ledgers stored under either form are returned.
                    oRecordSet.Open("Select " &
                                    "$Name as [Name], " &
                                    "$Parent as [Parent], " &
                                    "$_PrimaryGroup as [Primary Group], " &
                                    "$_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($_PrimaryGroup = 'Cash-In-Hand' Or $_PrimaryGroup = 'CashInHand')", oResultSet, 1, 3)

                    ' Any error from HttpReplace is ignored here, so a failure there does not send
                    ' control to the connection-failure message.
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' The connection is closed here because the outer handler is skipped by the
                    ' Exit Sub that follows.
                    If oResultSet IsNot Nothing Then oResultSet.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference
                ' relies on that.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' If the name is rejected, for example because a sheet already has it, the
                    ' current second is appended: at second 42 the name becomes
                    ' LL_NegBalInCashAcs_42. A second failure in the same second is not caught
                    ' here and reaches the outer handler.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_NegBalInCashAcs"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_NegBalInCashAcs" & "_" & Now.Second
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The worksheet is looked up by the active sheet's index, so the QueryTable lands
                ' on the sheet just added.
                oQuery = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables _
                                                                                       .Add(Connection:=oRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                ' cDs is a form-level field. It is reset to an empty DataSet and is not filled
                ' anywhere in this method.
                cDs = New DataSet

                'Assign and read data from DS
                oQuery.Refresh()
                ' The connection is set to Nothing after closing so the outer error handler does
                ' not try to close it a second time.
                oResultSet.Close()
                oResultSet = Nothing

                ' If this block throws, the progress bar is ended and alerts are turned back on,
                ' but the run continues to the empty-result check.
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' Selects row 1 from A1 to the last filled header cell to its right, which
                    ' limits the "$" replacement to the header row.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                    SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                    ReplaceFormat:=False)

                    ' The header cells are then overwritten with the alias names outright, so
                    ' their final text does not depend on the replacement above.
                    Globals.ThisAddIn.Application.Cells(1, 1).Value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).Value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).Value = "Closing Balance"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' Freezing with row 2 selected keeps header row 1 visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.Font.Bold = True

                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                    Try

                        ' Columns A to C hold text and are left-aligned. Column D holds the
                        ' closing balance and is right-aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select
                            ' AutoFilter from A1 applies to the contiguous data block around it.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try

                        Try
                            ' Errors in the column-name and sheet-name normalisation are ignored,
                            ' so the sheet keeps its current names.
                            Call HormoniseColName()
                            Call HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                            ' A1 has its alignment, wrap, indent and merge settings reset after
                            ' the whole-row header formatting above.
                            With Globals.ThisAddIn.Application.Selection
                                .HorizontalAlignment = Excel.Constants.xlCenter
                                .VerticalAlignment = Excel.Constants.xlCenter
                                .WrapText = False
                                .Orientation = 0
                                .AddIndent = False
                                .IndentLevel = 0
                                .ShrinkToFit = False
                                .ReadingOrder = Excel.Constants.xlContext
                                .MergeCells = False
                            End With
                        Catch ex As Exception

                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                ' On a formatting failure the progress bar is ended twice, once in the catch above
                ' and once here.
                Call EndProgressBar()
            Catch ex As Exception
                ' Errors such as a failed sheet add, a failed refresh or a rename collision land
                ' here. The Exit Sub skips the empty-result check, so a half-built sheet is left
                ' as is.
                Try
                    If oResultSet IsNot Nothing Then oResultSet.Close()
                Catch
                End Try
                Call EndProgressBar()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
        Catch ex As Exception
        End Try

        Try
            ' And evaluates all five cells. A query with no matching ledgers leaves only the
            ' header in row 1, so A2 to E2 are all empty and the branch runs.
            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                ' A1:XFD1048576 covers the whole grid, so the header row is cleared as well before
                ' the note is written.
                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                Globals.ThisAddIn.Application.Selection.ClearContents()
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
