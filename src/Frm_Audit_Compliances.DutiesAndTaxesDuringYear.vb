' Reads every ledger whose primary group is Duties & Taxes and whose closing balance is not zero,
' using ADO over an ODBC data source, and writes the rows into a new worksheet of the active Excel
' workbook. Control runs in order: open the connection, open a client-side recordset, add and name
' the sheet, fill it through a QueryTable, then format it and trim it. The sheet's final name goes
' into the form field CurrentSheetName. The Parent and Primary Group columns are kept only when
' their checkboxes are ticked. A sheet with no data row is replaced by the text "No Records
' Found".
Imports System.Data.OleDb
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

#Region "Additional Search Pack"
    Private Sub DutiesAndTaxesDuringYear()
        Try
            Dim pmyquerytable As Microsoft.Office.Interop.Excel.QueryTable
            Dim conn As Object = Nothing
            Dim rst = Nothing
            Dim n As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the data source
                ' name is picked to match the process bitness.
                If System.IntPtr.Size = 4 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC_9000;")
                ElseIf System.IntPtr.Size = 8 Then
                    conn = CreateObject("ADODB.Connection")
                    conn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            n = 1
            Try
                rst = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, so the whole result is fetched to the client;
                ' Open with 1 and 3 asks for a keyset cursor with optimistic locking.
                rst.CursorLocation = 3
                rst.Open("Select $Name as [Name], $Parent as [Parent], " _
                        & "$_PrimaryGroup as [Primary Group], " _
                        & "$_ClosingBalance as [Closing Balance] " _
                        & "From ListofAllLedgers " _
                        & "Where $_PrimaryGroup = 'Duties & Taxes' " _
                        & "And $_ClosingBalance <> 0", conn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                conn.Close()
                conn = Nothing
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every ActiveSheet reference below relies
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TransDutiesTaxesDurYear"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TransDutiesTaxesDurYear" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The query table writes the recordset at A1 of the new sheet. The recordset and
            ' connection are closed after Refresh, whether or not it succeeds.
            pmyquerytable = Globals.ThisAddIn.Application.Worksheets(
                Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.
                                Add(Connection:=rst,
                                    Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' The shared cDs field is reset to an empty DataSet on each run; nothing in this
            ' method fills it.
            cDs = New System.Data.DataSet
            Try
                pmyquerytable.Refresh()
            Finally
                rst.Close()
                conn.Close()
                conn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The range runs from A1 right to the last filled cell of the header row, so the
                ' "$" removal touches only the headers the query wrote.
                Dim lastCol = Globals.ThisAddIn.Application.Activesheet.Range(Globals.ThisAddIn.Application.Selection,
                                              Globals.ThisAddIn.Application.Selection.
                                                            End(XlDirection.xlToRight))
                lastCol.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart,
                                                     SearchOrder:=XlSearchOrder.xlByRows,
                                                     MatchCase:=False, SearchFormat:=False,
                                                     ReplaceFormat:=False)

                ' Headers are written by fixed position, so they assume the SELECT column order:
                ' Name, Parent, Primary Group, Closing Balance.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' With row 2 selected, FreezePanes freezes everything above it, so header row 1
                ' stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                ' Column D holds Closing Balance at this point because no column has been deleted
                ' yet; errors while styling it are ignored.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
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
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' Column C is deleted before column B on purpose. If B went first, Primary
                    ' Group would shift into B and Closing Balance into C, and deleting C would
                    ' then remove the balances. With both boxes unticked, C (Primary Group) goes
                    ' first, then B (Parent), which leaves Name in A and Closing Balance in B.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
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
                    ' The test runs after the deletions, so it looks at whatever columns remain.
                    ' If row 2 is empty in columns A to E, the query returned no ledgers, and the
                    ' whole sheet is cleared down to a single message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                       Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                       Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                       Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                       Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 is the full extent of a worksheet in the current Excel
                        ' grid, so ClearContents empties every cell while keeping the formatting.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
        Catch ex As Exception
            EndProgressBar()
        End Try
    End Sub

#End Region

End Class
