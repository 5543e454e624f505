' Pulls every record of the groups table from an ODBC data source through late-bound ADODB objects
' and lays it out as a formatted, filterable table on a new worksheet of the host Excel workbook.
' One routine runs the whole path in a fixed order. It opens the connection, opens a client-side
' recordset and records the run in the activity log unless it is a rerun. It then adds and names a
' sheet, copies the recordset onto it through a query table, and relabels headers, formats
' columns, checks for an empty result and sorts. The progress indicator is ended on each error
' exit, and the connection and recordset are closed once the query table has been refreshed.
Imports WINCER_GRD.C1FlexGridX
Imports WINCER_PF.processThread
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports WINCER_GRD.C1FlexGridX.SortFlags
Imports WINCER_GRD.C1.Win.C1FlexGrid
Imports WINCER_GRD.C1.C1Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing; it works on the active workbook and on shared fields
    ''' such as GFName, CurrentSheetName and the activity-log fields, which other members read.
    ''' </summary>
    Sub Accounting_Groups()    '' Accounting Groups
        Try
            Dim SqlQuery As String = Nothing
            Dim FromTable As String = Nothing
            ' The 24 fields are listed in the order that the header labels written to cells (1,1)
            ' through (1,24) assume. Adding, removing or reordering a field here means changing
            ' those labels and the column letters used below for alignment and number style.
            SqlQuery = "$Name as [Name]" & "," &
                "$Parent as [Parent]" & "," &
                "$_PrimaryGroup as [Primary Group]" & "," &
                "$_GrandParent as [Grand Parent]" & "," &
                "$_OpeningBalance as [Opening Balance]" & "," &
                "$_ClosingBalance as [Closing Balance]" & "," &
                "$_DebitOpeningBalance as [Debit Opening Balance]" & "," &
                "$_DebitTotals as [Debit Totals]" & "," &
                "$_DebitClosingBalance as [Debit Closing Balance]" & "," &
                "$_CreditOpeningBalance as [Credit Opening Balance]" & "," &
                "$_CreditTotals as [Credit Totals]" & "," &
                "$_CreditClosingBalance as [Credit Closing Balance]" & "," &
                "$_OverdueBills as [Overdue Bills]" & "," &
                "$_CashInFlow as [Cash InFlow]" & "," &
                "$_CashOutFlow as [Cash OutFlow]" & "," &
                "$_ThisYearBalance as [This Year Balance]" & "," &
                "$_PrevYearBalance as [Previous Year Balance]" & "," &
                "$_ThisQuarterBalance as [This Quarter Balance]" & "," &
                "$_PrevQuarterBalance as [Previous Quarter Balance]" & "," &
                "$CreatedDate,$CreatedBy,$AlteredOn,$AlteredBy,$$Alias"
            FromTable = "Groups"
            WINCER_PF.processThread.Show("Loading Ledger Groups Results...Please Wait")
            Dim cn As Object = Nothing   ''ADODB.Connection
            Dim rs As Object = Nothing   ''ADODB.Recordset
            Try
                ' The DSN depends on process bitness. IntPtr.Size is 4 in a 32-bit process and 8
                ' in a 64-bit one, so the ODBC entry matching the running add-in is used.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to connect is reported as the data source not being open, and the
                ' routine stops before the workbook is touched.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                ' Errors from HttpReplace are swallowed here and at each later call, so it never
                ' halts the load.
                HttpReplace()
            Catch ex As Exception
            End Try
            Dim index As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset
                ' and adLockOptimistic. The client-side cursor keeps the whole result locally for
                ' the query table to read.
                rs.CursorLocation = 3   ''ADODB.CursorLocationEnum.adUseClient
                rs.Open("Select " & SqlQuery & " from  " & FromTable & " ", cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' If the query fails, the connection opened above is closed and screen updating is
                ' switched back on before returning.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                cn.Close()
                cn = Nothing
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            GFName = "Ledger Groups"
            Try
                ' On a rerun, Exit Try jumps past this whole block, so no activity-log entry is
                ' added and the log fields keep their earlier values.
                If TCAAT_Rerun_Status = "Yes" Then
                    Exit Try
                End If
                Try
                    GetCompanyName()
                Catch ex As Exception
                End Try
                ALgReActualFuncName = "Ledger Groups"
                ALgReFirstFld = gReFirstFld
                ALgReSecFld = gReSecFld
                ' Each name is read in its own Try, so a missing workbook or sheet leaves only
                ' that field unset. These reads happen before Sheets.Add, so they describe the
                ' sheet that was active before the new one.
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
            Catch ex As Exception
            End Try
            ' The added sheet becomes the active sheet, and every later ActiveSheet call acts on
            ' it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_LedgerGroups"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Excel refuses a sheet name already used in the workbook, so a repeat run falls
                ' back to a suffixed name. For example, when Now.Millisecond is 437 the sheet
                ' becomes All_LedgerGroups_437. CurrentSheetName takes whichever name was actually
                ' set.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_LedgerGroups" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The query table is bound to the open recordset and fills from A1. Refresh has to run
            ' before rs.Close, because it is what copies the rows onto the sheet.
            Dim oQryTable As QueryTable
            With Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index)
                oQryTable = .QueryTables.Add(Connection:=rs,
                Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            End With
            cDs = New DataSet
            oQryTable.Refresh()
            rs.Close()
            rs = Nothing
            cn.Close()
            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects from A1 rightwards to the last contiguous header cell, so the replace
                ' below strips "$" only within the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Each of the 24 headers is then overwritten with a fixed label, position by
                ' position, matching the select list order.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Grand Parent"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Opening Balance"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "Debit Opening Balance"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "Debit Totals"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "Debit Closing Balance"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Credit Opening Balance"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "Credit Totals"
                Globals.ThisAddIn.Application.Cells(1, 12).value = "Credit Closing Balance"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "Overdue Bills"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Cash InFlow"
                Globals.ThisAddIn.Application.Cells(1, 15).value = "Cash OutFlow"
                Globals.ThisAddIn.Application.Cells(1, 16).value = "This Year Balance"
                Globals.ThisAddIn.Application.Cells(1, 17).value = "Previous Year Balance"
                Globals.ThisAddIn.Application.Cells(1, 18).value = "This Quarter Balance"
                Globals.ThisAddIn.Application.Cells(1, 19).value = "Previous Quarter Balance"
                Globals.ThisAddIn.Application.Cells(1, 20).value = "Created On"
                Globals.ThisAddIn.Application.Cells(1, 21).value = "Created By"
                Globals.ThisAddIn.Application.Cells(1, 22).value = "Altered On"
                Globals.ThisAddIn.Application.Cells(1, 23).value = "Altered By"
                Globals.ThisAddIn.Application.Cells(1, 24).value = "Alias"


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try

                    ' Columns E to T hold Opening Balance through Created On, and V holds Altered
                    ' On. Each of these is right aligned over its whole height.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:T2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("V2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Catch ex As Exception
                End Try
                Try
                    ' Comma number style is applied to whole columns B to S, header cells
                    ' included.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(("B:S")).EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 spreads over the contiguous region around it, giving each
                    ' header a filter dropdown.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    ' Both calls share one Try, so if the first throws, the second is skipped.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' The result counts as empty when the first five cells of row 2 are all blank.
                    ' In that case everything up to XFD1048576, the last cell of a worksheet, is
                    ' cleared and only a notice is left in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range(("A1:XFD1048576")).Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If

                Catch ex As Exception
                End Try
                Try
                    ' Sorting runs after the empty check, so it sees either the loaded table or
                    ' the single notice cell.
                    Sorting_Data()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Alerts stay off after a successful load; only the error path below sets them
                ' back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
        Catch ex As Exception
            ' Any failure not caught further in only ends the progress indicator, with no message
            ' shown.
            EndProgressBar()
        End Try
    End Sub

End Class
