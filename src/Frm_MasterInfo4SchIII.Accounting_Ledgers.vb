' Loads the ledger master list from a Tally ODBC source into a new Excel worksheet and formats it
' as a report. Accounting_Ledgers opens an ADODB connection whose DSN depends on process bitness
' and runs a select against ListofAllLedgers. Unless this is a rerun, it then records an
' activity-log entry. Next it adds a sheet, binds a QueryTable to the recordset, refreshes it and
' closes both ADO objects. Finally it rewrites the header row, sets alignment, number styles,
' filter and frozen panes, replaces an empty result with a "No Records Found" marker, and sorts.
' It reads and sets shared form state such as GFName, CurrentSheetName and the activity-log
' fields.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports System.Net.Mime.MediaTypeNames
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Tools.Ribbon
Imports PRISAREX_PF

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

#Region "Accounting_Ledgers (GLC_GLD)"
    ''' <summary>
    ''' Runs as one pass with no parameters; most steps sit in their own Try blocks, so one failing
    ''' formatting step does not stop the rest of the report.
    ''' </summary>
    Public Sub Accounting_Ledgers()
        Try
            Dim FetchQuery, TableName As String
            FetchQuery = Nothing : TableName = Nothing

            ' Each $-prefixed Tally field becomes one output column, 18 in all, in the same order
            ' as the header labels written after the refresh. $AlteredBy, $CreatedDate, $CreatedOn
            ' and $$Alias have no bracketed alias, which is one reason the header row is
            ' overwritten later.
            FetchQuery = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group],$OpeningBalance as [Opening Balance], $_ClosingBalance as [Closing Balance],$_OnAccountValue as [On Account Value], $_CashInFlow as [Cash InFlow], $_CashOutFlow as [Cash OutFlow],$_ThisYearBalance as [This Year Balance], $_PrevYearBalance as [Previous Year Balance], $_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance], $AlteredOn as [Altered On],$AlteredBy,$CreditLimit as [Credit Limit],$CreatedDate,$CreatedOn,$$Alias "
            TableName = "ListofAllLedgers"

            processThread.Show("Loading List of Ledgers Results...Please Wait")
            Dim QryTbl_MastInfo4SchIII As Excel.QueryTable
            Dim Cn_MastInfo4SchIII, Rs_MastInfo4SchIII As Object
            Dim ProTallyConnection As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the ODBC driver the host process can load.
                If IntPtr.Size = 4 Then
                    Cn_MastInfo4SchIII = CreateObject("ADODB.Connection")
                    Cn_MastInfo4SchIII.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Cn_MastInfo4SchIII = CreateObject("ADODB.Connection")
                    Cn_MastInfo4SchIII.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As System.Exception
                ' A failed connection is reported as Tally not being open; the method leaves
                ' before any sheet is added, so the workbook is unchanged.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' HttpReplace is called after the connection, after the query opens, and once
                ' more; its errors are ignored each time.
                Call HttpReplace()
            Catch ex As System.Exception
            End Try

            ProTallyConnection = 1
            Try
                Rs_MastInfo4SchIII = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic. With a client-side cursor, the rows are fetched into the
                ' recordset before Excel reads it.
                Rs_MastInfo4SchIII.CursorLocation = 3
                Rs_MastInfo4SchIII.Open("Select " & FetchQuery & " from  " & TableName & " ", Cn_MastInfo4SchIII, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As System.Exception
                End Try
            Catch ex As System.Exception
                ' The connection opened above is closed here, so a failed query does not leave the
                ' ODBC link open when the method exits.
                If Cn_MastInfo4SchIII IsNot Nothing Then Cn_MastInfo4SchIII.Close() : Cn_MastInfo4SchIII = Nothing
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As System.Exception
            End Try

            GFName = "List of Ledgers"

            Try
                ' When TCAAT_Rerun_Status is "Yes", logging is skipped. Otherwise, workbook, sheet
                ' and path are captured before Sheets.Add, so the log names the sheet that was
                ' active when the report was started.
                If TCAAT_Rerun_Status = "Yes" Then
                Else
                    Try
                        Call GetCompanyName()
                    Catch ex As System.Exception

                    End Try
                    ALgReActualFuncName = "List of Ledgers" : ALgReFirstFld = gReFirstFld : ALgReSecFld = gReSecFld
                    Try
                        ' Each lookup has its own Try, so a missing active workbook or sheet
                        ' leaves only that one log field unset.
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As System.Exception

                    End Try
                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As System.Exception

                    End Try
                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As System.Exception

                    End Try
                    Call TCAAT_AddTo_Table(1)
                End If
            Catch ex As System.Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference points
            ' to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As System.Exception
                ' If the name is already taken, a millisecond suffix is added, for example
                ' All_ListofLedgers_437. If that rename also throws, control goes to the outer
                ' handler at the end.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Call Delimiters()
            Catch ex As System.Exception
            End Try
            Try
                ' The QueryTable writes the recordset's field names into row 1 and the data from
                ' row 2 down, starting at A1 of the new sheet.
                QryTbl_MastInfo4SchIII = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rs_MastInfo4SchIII, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                Call QryTbl_MastInfo4SchIII.Refresh()
            Finally
                ' The QueryTable reads the recordset during Refresh, so the recordset and the
                ' connection are closed only after it.
                Call Rs_MastInfo4SchIII.Close() : Rs_MastInfo4SchIII = Nothing
                Call Cn_MastInfo4SchIII.Close() : Cn_MastInfo4SchIII = Nothing
            End Try
            Try
                ' Alerts are turned off so the Replace below does not raise an Excel prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 1).Select 'onsrt
                ' The selection runs from A1 to the last contiguous filled cell to the right, so
                ' the "$" strip reaches only header cells, for example "$AlteredBy" becomes
                ' "AlteredBy".
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select 'onsrt
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False) 'onsrt
                ' These labels map to the FetchQuery columns by position, so adding or reordering
                ' a field means changing both lists together.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Closing Balance" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 6).value = "On Account Value" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 7).value = "Cash InFlow" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 8).value = "Cash OutFlow" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 9).value = "This Year Balance" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Previous Year Balance" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 11).value = "This Quarter Balance" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 12).value = "Previous Quarter Balance" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 13).value = "Altered On" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Altered By" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 15).value = "Credit Limit" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 16).value = "Created Date" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 17).value = "Created On" 'onsrt
                Globals.ThisAddIn.Application.Cells(1, 18).value = "Alias" 'onsrt

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33 'on psrt
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment =
                    Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment =
                    Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment =
                Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes row 1, so the headers stay visible
                ' while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select 'onsrt

                ' Format Header Row
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment =
                Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment =
                Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                'Format Number Columns
                Try '' added on 10/05/2012
                    ' D through M hold the balances, flows and Altered On; O is Credit Limit.
                    ' These columns are right-aligned. Selecting from row 2 keeps the centered
                    ' header row out of the starting selection.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2:M2").Select 'cell 2,2 is appearing at top add space incase of 2 rows
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment =
                    Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("O2").Select 'cell 2,2 is appearing at top add space incase of 2 rows
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment =
                    Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try

                Try
                    ' Comma style covers D:L (Opening Balance to Previous Quarter Balance) and O,
                    ' but not M, so the Altered On column keeps its own format.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:L").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("O").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' AutoFilter is applied to the contiguous region around A1, which is the
                    ' header plus the data rows.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try
                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' Empty first five cells in row 2 mean the query returned no rows. The whole
                    ' grid is cleared, including the headers, and only the marker text is left.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        'CREATE QUERY TABLES FIELDS WHICH ARE BLANK
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As System.Exception

                End Try
                Try
                    ' Sorting runs last, after the header text and the empty-result check are
                    ' final.
                    Call Sorting_Data()
                Catch ex As System.Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' On this path alerts stay off; only the handler below sets DisplayAlerts back to
                ' True.
                Globals.ThisAddIn.Application.DisplayAlerts = False 'onsrt

            Catch ex As System.Exception
                ' A failure anywhere in formatting ends the progress display and restores Excel
                ' alerts, but leaves the partly formatted sheet in place.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As System.Exception
            ' This catches errors outside the inner handlers, such as the sheet rename fallback or
            ' the QueryTable refresh, and only ends the progress bar.
            EndProgressBar()
        End Try
    End Sub
#End Region

End Class
