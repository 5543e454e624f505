' Pulls ledger accounts whose names contain "Interest" or "Fee" and whose closing balance is
' nonzero from an ODBC data source through late-bound ADO, and writes them to a new worksheet in
' the active Excel workbook through a QueryTable. Control runs in stages: open the connection,
' open a recordset with the query, add and name a sheet, bind the recordset to a QueryTable and
' refresh it, then format the result. If the connection or the query fails, the method ends the
' progress bar, shows a message, restores screen updating and returns early. Most formatting steps
' swallow their own errors, so one failed step does not stop the rest. The Chk_Parent and
' Chk_PrimaryGroup checkboxes decide which optional columns survive.
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub TransInterestAndLateFees()
        Dim connection As Object, cursor1 As Object, querytable As QueryTable
        Try
            connection = Nothing
            cursor1 = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the process bitness; any other size leaves connection as Nothing.
                If IntPtr.Size = 4 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    connection = CreateObject("ADODB.Connection")
                    connection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim counter As Integer = 1
            Try
                cursor1 = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and the Open call passes cursor type 1
                ' (adOpenKeyset) and lock type 3 (adLockOptimistic), giving a client-side
                ' recordset that the QueryTable can read.
                cursor1.CursorLocation = 3
                ' Each $-prefixed field is aliased to a bracketed name, and the filter keeps a
                ' ledger only if its name has either word and its balance is not 0.
                cursor1.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($Name Contains 'Interest' Or $Name Contains 'Fee') And $_ClosingBalance <> 0", connection, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                ' State 0 means closed, so only a connection that actually opened is closed before
                ' leaving.
                If connection IsNot Nothing AndAlso connection.State <> 0 Then connection.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Renaming throws if a sheet with that name already exists; the fallback takes a name
            ' from FreeSheetName with an underscore prefix, and either branch stores the final
            ' name in CurrentSheetName.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TransInterestAndLateFees"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = FreeSheetName("LL_TransInterestAndLateFees_")
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable reads the open recordset and places the rows starting at A1; the
            ' connection is closed only after Refresh, because the recordset needs it while rows
            ' are fetched.
            querytable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cursor1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            querytable.Refresh()
            connection.Close()
            connection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes row 1, so the headers stay
                ' visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    ' Column D holds the closing balance, which gets Comma number style and right
                    ' alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before B on purpose: deleting B first would shift
                    ' Primary Group into B and Closing Balance into C, so a later C delete would
                    ' remove the balances.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try

                Try
                    ' Empty cells in row 2 across A to E mean the query returned no rows, so the
                    ' whole sheet is cleared and only "No Records Found" remains in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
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
                ' Reached only by a formatting failure outside the inner Try blocks; it ends the
                ' progress bar and turns alerts back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Catches any other failure, shows its message, and closes the connection first if it
            ' is still open.
            EndProgressBar()
            If connection IsNot Nothing AndAlso connection.State <> 0 Then connection.Close()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
