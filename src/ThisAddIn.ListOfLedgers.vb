' Builds a new worksheet that lists the ledger names read from an ODBC data source through ADODB.
' ListOfLedgers opens a connection, then queries a client-side recordset and binds it to an Excel
' QueryTable on a freshly added sheet. It then formats that sheet and replaces it with a message
' when no data rows arrived. A failure to connect or query shows a message and exits early, while
' most formatting failures are swallowed so the sheet is still produced.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports PRISAREX_PF
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core
Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase



    Friend Sub ListOfLedgers()
        Try
            processThread.Show("Loading List of LedgerNames Results...Please Wait")
            Dim newQueryTable As Excel.QueryTable
            Dim conn = Nothing
            Dim rs = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' follows the bitness of the host Excel, since an ODBC driver must match the
                ' calling process.
                If IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Ending the progress display and restoring ScreenUpdating before leaving keeps
                ' Excel from staying frozen behind the wait window.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Dim LOOPHEAD = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                rs.CursorLocation = 3
                rs.Open("Select $Name as [Name] From ListofAllLedgers", conn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection is already open when the query fails, so it is closed here before
                ' exiting.
                conn.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference in this
            ' method targets it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try

                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mismatched_LedgerNames"
            Catch ex As Exception
                ' Renaming throws when a sheet already has that name, so the current millisecond
                ' (0 to 999) is appended, for example "Mismatched_LedgerNames_417"; a second
                ' collision falls to the outer handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mismatched_LedgerNames" & "_" & Now.Millisecond
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Try
                ' The QueryTable writes the recordset's header and rows starting at A1 when
                ' refreshed; the Finally block closes both the recordset and the connection
                ' whether or not Refresh succeeds.
                newQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                newQueryTable.Refresh()
            Finally
                rs.Close()
                conn.Close()
            End Try
            conn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' This strips "$" from the contiguous header cells running right from A1, because
                ' the field names from the query can carry it.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' A1 is then overwritten with a fixed caption regardless of the returned field
                ' name.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "LedgerNames"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before setting FreezePanes so that only row 1, the header,
                ' stays frozen while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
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
                Try
                    ' The result counts as empty when cells A2 through E2 all hold no value, which
                    ' happens when the query returned no rows.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                        ' A1:XFD1048576 covers the whole grid of a modern worksheet, so everything
                        ' including the header is cleared before the message is written.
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
                EndProgressBar()
            End Try
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' The wait window is closed on every path that reaches the end, including after the outer
        ' handler has called EndProgressBar, but not on the early Exit Sub paths.
        processThread.Close()
    End Sub

End Class
