' Builds a worksheet of ledgers whose primary group or own name contains "Suspense" and whose
' closing balance is non-zero. The data comes over ODBC through late-bound ADO objects. The method
' opens a connection, runs the ledger query into a recordset, adds a new sheet and binds the
' recordset to it through a QueryTable. After the data lands, it relabels and formats the header
' row, styles the balances, adds an autofilter, and removes optional columns according to the
' form's checkboxes. If no rows came back, the sheet is replaced by a message, and a failure to
' connect or query ends the progress bar and shows a message before leaving.
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlVAlign
Imports Microsoft.Office.Interop.Excel.XlHAlign
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub TransactionsInSuspenseAccount()
        ' Declared outside the outer Try so that the final Catch can still close the connection.
        Dim oCon As Object = Nothing
        Try
            Dim oRS As Object = Nothing
            Dim sCompany As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN opened
                ' matches the bitness of the host process.
                If IntPtr.Size = 4 Then
                    oCon = CreateObject("ADODB.Connection")
                    oCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oCon = CreateObject("ADODB.Connection")
                    oCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            sCompany = 1

            Try

                oRS = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the recordset's rows are held in a client-side cursor.
                oRS.CursorLocation = 3
                ' Opened with a keyset cursor (1) and optimistic locking (3). The filter keeps a
                ' ledger when either its primary group or its name contains "Suspense", and drops
                ' any ledger whose closing balance is zero.
                oRS.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($_PrimaryGroup Contains 'Suspense' Or $Name Contains 'Suspense') And $_ClosingBalance <> 0", oCon, 1, 3)
                Try

                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                If oCon IsNot Nothing Then oCon.Close()
                Exit Sub
            End Try

            Try

                HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws if a sheet of that name already exists in the workbook, which
                ' sends control to the fallback below.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TransInSuspenseAcs"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' The suffix is the current millisecond (0 to 999), for example
                ' "LL_TransInSuspenseAcs_417"; a clash on that name too would reach the outermost
                ' Catch and show its message.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TransInSuspenseAcs_" & (Now.Millisecond)
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try

                Delimiters()
            Catch ex As Exception

            End Try
            Dim qt As QueryTable = Nothing

            ' Binds the recordset to the new sheet so that a refresh writes the field names in row
            ' 1 and the rows beneath them, starting at A1.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet

            qt.Refresh()
            ' The connection is closed only after Refresh has copied the rows onto the sheet.
            oCon.Close()
            oCon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the contiguous header cells from A1 rightwards, so the "$" removal
                ' touches only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The headers are then written explicitly, so row 1 reads the same whatever field
                ' names the query returned.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = xlVAlignTop 'VERTICAL TEXT ALLIGNMENT TO TOP
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' With row 2 selected, freezing panes keeps the header row visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    ' Column D still holds Closing Balance at this point, because no column has
                    ' been removed yet.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = xlHAlignRight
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
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' C is removed before B on purpose. Deleting B first would shift Primary Group
                    ' into B and Closing Balance into C, so the later C deletion would remove the
                    ' balances.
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
                    ' Empty cells across the first five columns of row 2 mean the query returned
                    ' no ledgers, so the whole grid is cleared and only a message is left in A1.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And
                        (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And
                        (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And
                        (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And
                        (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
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
                ' A formatting failure only ends the progress bar and restores alerts; the sheet
                ' already holds the data.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            EndProgressBar()
            Try
                ' The close is wrapped in its own Try so that a failure here does not replace the
                ' original error shown below.
                If oCon IsNot Nothing Then oCon.Close()
            Catch
            End Try
            oCon = Nothing
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
