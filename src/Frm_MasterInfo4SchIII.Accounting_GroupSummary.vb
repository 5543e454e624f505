' Builds a "Group Summary" worksheet in the active Excel workbook from the Groups table of an ODBC
' accounting data source. It opens an ADO connection and recordset and records the run in the
' activity log unless this is a rerun. It then adds a new sheet and lets an Excel QueryTable pull
' the recordset into it. Finally it relabels and formats the 27 columns, turns flag values into
' Yes/No, and writes "No Records Found" when nothing came back. The progress bar started at the
' beginning is closed on the early returns, on the normal path and in the error handler.
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    Public Sub Accounting_GroupSummary()
        ' The outer Try has an empty handler, so an exception thrown inside the inner handler (for
        ' example while showing its message) ends the method silently.
        Try
            Try
                Dim strQryAct As String = Nothing
                Dim strQryFrom As String = Nothing
                ' The order of these 27 fields fixes the sheet layout: columns A–Q (1–17) are
                ' names and amounts, and R–AA (18–27) are the flag fields that are later turned
                ' into Yes/No.
                strQryAct = "$Parent,$_PrimaryGroup,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance," & _
                            "$_OpeningBalance,$_ClosingBalance,$_CreditTotals,$_DebitTotals,$_DebitClosingBalance,$_CreditClosingBalance," & _
                            "$_DebitOpeningBalance,$_CreditOpeningBalance,$_OverdueBills,$_CashInFlow,$_CashOutFlow,$IsBillWiseOn,$IsCostCentresOn," & _
                            "$IsSubLedger,$IsRevenue,$AffectsGrossProfit,$IsDeemedPositive,$TrackNegativeBalances,$_IsReserved,$_HasBillwise,$_HasCostCentres"
                strQryFrom = "Groups"
                STartProgressBar()
                Dim qt As Excel.QueryTable
                'QUERY   New ODBC Query
                Dim DBConn As Object = Nothing
                Dim DBRecordSet As Object = Nothing
                Dim i As Integer
                Try
                    ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit process
                    ' and 8 in a 64-bit one, which selects the 32-bit or 64-bit DSN name.
                    If IntPtr.Size = 4 Then
                        DBConn = CreateObject("ADODB.Connection")
                        DBConn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        DBConn = CreateObject("ADODB.Connection")
                        DBConn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' A failed connection is taken to mean the data source is not open; the
                    ' progress bar is closed and the method returns before any sheet is created.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", _
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                i = 1
                Try
                    ' Create a new Recordset object.
                    DBRecordSet = CreateObject("ADODB.Recordset")
                    ' 3 is adUseClient; the client-side cursor keeps the whole result in memory so
                    ' it can be handed to the QueryTable as its connection.
                    DBRecordSet.CursorLocation = 3

                    'open DBrecordset
                    DBRecordSet.Open("Select " & strQryAct & " from  " & strQryFrom & " ", DBConn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    Try
                        ' The connection is closed on a failed query, ignoring any close error, so
                        ' the message is still shown.
                        DBConn.Close()
                    Catch
                    End Try
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", _
                           MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                GFName = "Group Summary"
                Try
                    ' On a rerun nothing is written to the activity log; otherwise the job name,
                    ' workbook and sheet are recorded before the new sheet exists.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try

                        ALgReActualFuncName = "Group Summary" 'Job Act Name
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld


                        ' Each workbook property is read in its own Try so that, for example,
                        ' having no active workbook leaves that field unchanged without skipping
                        ' the other fields or the log call.
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try

                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try
                        TCAAT_AddTo_Table(1)
                    End If
                Catch ex As Exception

                End Try

                ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference
                ' depends on that.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Group_Summary"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    ' If "Group_Summary" already exists, the current millisecond is appended, e.g.
                    ' "Group_Summary_437".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Group_Summary" & "_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Try
                    ' The recordset is passed as the QueryTable connection with A1 as the
                    ' destination, so Refresh writes the field names in row 1 and one row per
                    ' group below.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=DBRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet()
                    qt.Refresh()
                Finally
                    ' The Finally closes the recordset and connection even if Refresh fails; the
                    ' exception then reaches the outer handler, which reports that the summary
                    ' could not be completed.
                    DBRecordSet.Close()
                    DBRecordSet = Nothing
                    DBConn.Close()
                    DBConn = Nothing
                End Try
                Try
                    ' Excel prompts are suppressed during the replace and clear steps; alerts are
                    ' switched back on at the end of this block and in its handler.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ' The selection runs from A1 to the last contiguous header cell, so "$" is
                    ' removed only from the field names in row 1.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("R:AA").Select()
                    ' Whole-cell matching limits this to cells equal to exactly 1, -1 or 0 in
                    ' columns R–AA. A flag of -1 becomes "Yes", while amounts such as 10 or 0 in
                    ' C–Q are left alone.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Prev. Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Prev. Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Credit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Debit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Debit Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Credit Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Debit Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Credit Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Overdue Bills"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Cash InFlow"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Cash OutFlow"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Is Bill-Wise On"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Is Cost Centres On"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Is Sub-Ledger"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "Is Revenue"
                    Globals.ThisAddIn.Application.Cells(1, 22).value = "Affects Gross Profit"
                    Globals.ThisAddIn.Application.Cells(1, 23).value = "Is Deemed Positive"
                    Globals.ThisAddIn.Application.Cells(1, 24).value = "Track Negative Balances"
                    Globals.ThisAddIn.Application.Cells(1, 25).value = "Is Reserved"
                    Globals.ThisAddIn.Application.Cells(1, 26).value = "Has Bill-wise"
                    Globals.ThisAddIn.Application.Cells(1, 27).value = "Has Cost Centres"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes the header row above it.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:Q").EntireColumn.Select()
                        ' Columns C–Q hold the 15 balance, total, bill and cash-flow amounts, so
                        ' only these get the Comma number style.
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C2:Q2").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception
                    End Try


                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter is applied to the contiguous region around A1, adding filter
                        ' buttons to the header row.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try

                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    Try
                        ' If the first five cells of row 2 are all empty, the query is treated as
                        ' having returned no groups. The whole sheet, whose full extent is
                        ' A1:XFD1048576, is cleared, leaving only the message.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    ' Alerts are turned back on after a normal run, as on the failure path
                    ' below.
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception

                    ' A formatting failure leaves the data in place; the method only closes the
                    ' progress bar and restores alerts, and the progress bar is closed again just
                    ' after.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' Any failure earlier in the method, including during Refresh, ends here with its
                ' exception message.
                MessageBox.Show("Group Summary could not be completed. " & ex.Message, "eCAAT", _
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
        End Try
    End Sub
End Class
