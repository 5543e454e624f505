' Pulls the cash-in-hand ledgers from Tally over ODBC into a new Excel worksheet and shapes that
' sheet into a report. CashPymtAcInRcpt4Ledgers opens an ADODB connection, runs one query against
' ListofAllLedgers, and binds the resulting recordset to a QueryTable on a freshly added sheet. It
' then renames the headers, formats the sheet and drops optional columns according to the form's
' checkboxes. Connection and query failures end the progress bar, show a message and return early.
' The new sheet's name is stored in the shared CurrentSheetName field, and the helper calls such
' as HttpReplace and Delimiters have their errors swallowed.
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Expects Tally to be running with a company selected and Excel to have an active workbook;
    ''' the output always lands on a new sheet, which becomes the active one.
    ''' </summary>
    Private Sub CashPymtAcInRcpt4Ledgers()
        Try
            Dim QryTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing
            Dim iFlds As Integer
            Try
                '----Connect to Tally
                If IntPtr.Size = 4 Then
                    ' The DSN is picked by process bitness: an IntPtr.Size of 4 means a 32-bit
                    ' process and the TallyODBC_9000 DSN, and a size of 8 selects the 64-bit
                    ' TallyODBC64_9000 DSN.
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is reported as Tally not being open, and
                ' screen updating is switched back on before leaving.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            iFlds = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' Cursor type 1 and lock type 3 in the Open call are the ADO keyset and optimistic
                ' settings; with a client cursor the rows are fetched to this side.
                rs.CursorLocation = 3 'adUseClient
                ' Both spellings of the cash primary group are matched, so either naming of the
                ' group in Tally returns rows.
                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Cash-In-hand' Or $_PrimaryGroup = 'CashInHand'", cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                ' The connection opened above is closed here, because returning early skips the
                ' later close.
                If cn IsNot Nothing Then cn.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CashPymtAcsInRcpt"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Excel refuses a duplicate sheet name, so a retry appends the current
                ' millisecond; for example, 347 gives LL_CashPymtAcsInRcpt_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CashPymtAcsInRcpt_" & CStr(Now.Millisecond)
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable takes the open ADO recordset as its connection and writes the rows
            ' starting at A1 of the new sheet.
            QryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            Try
                ' On failure the recordset and connection are closed before the rethrow, and the
                ' outer handler then shows the error text.
                QryTable.Refresh()
            Catch
                If rs.State <> 0 Then rs.Close()
                cn.Close()
                Throw
            End Try
            ' The data now lives in the sheet, so the Tally connection is no longer needed.
            cn.Close()
            cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects the contiguous header cells to the right of A1 so that the Replace below
                ' strips any dollar signs from them.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
  SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False,
  ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Freezing panes while row 2 is selected keeps the header row visible when
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.Columns.autofit
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    ' Column D holds Closing Balance, and the Comma style gives it thousands
                    ' separators.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Dim a_RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B; in the reverse order, removing B would
                    ' shift Primary Group into B, and the second delete would hit Closing Balance.
                    If Not Chk_PrimaryGroup.Checked Then Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    If Not Chk_Parent.Checked Then Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                Try
                    ' Blank cells across the first five columns of row 2 mean the query returned
                    ' no data rows, so the whole sheet is cleared and replaced by a single note.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Formatting errors only end the progress bar and restore alerts; no message is
                ' shown, and whatever was already written stays on the sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Catches anything rethrown above, including a failed QueryTable refresh, and shows
            ' its message text.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
