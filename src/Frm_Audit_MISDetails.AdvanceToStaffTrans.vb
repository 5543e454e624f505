' Builds an Excel worksheet that lists Tally ledgers whose names contain both "staff" and
' "advance" and that carry a negative closing balance. The code opens an ADODB connection through
' an ODBC DSN, runs the ledger query into a recordset, and binds that recordset to a QueryTable on
' a newly added sheet. Refreshing the QueryTable writes the rows from A1, and the connection is
' then closed. The sheet is then formatted, and columns are deleted according to the form's check
' boxes. If the query returns no rows, the sheet is replaced with a "No Records Found" notice.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.Office
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Drawing.Color
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports System.Web
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports System.Globalization.CultureInfo
Imports System.Diagnostics.Process

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every later step works on Excel's ActiveSheet, so it assumes the sheet added here stays
    ''' active for the whole run.
    ''' </summary>
    Private Sub AdvanceToStaffTrans()
        Try
            Dim Tallyadp As QueryTable
            Dim TallyConn As Object = Nothing
            Dim table As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and this picks the
                ' matching DSN. The process bitness must match the ODBC driver's bitness.
                If IntPtr.Size = 4 Then
                    TallyConn = CreateObject("ADODB.Connection")
                    TallyConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    TallyConn = CreateObject("ADODB.Connection")
                    TallyConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' If the connection fails, the method ends the progress bar, restores screen
                ' updating and exits before any sheet is created.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Each HttpReplace call sits in its own empty handler, so a failure there never
                ' stops the export.
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim i As Integer = 1
            Try
                table = CreateObject("ADODB.Recordset")
                ' 3 is ADO's client-side cursor, and the later 1, 3 arguments request a keyset
                ' cursor with optimistic locking. The recordset is then fully fetched before the
                ' QueryTable reads it.
                table.CursorLocation = 3

                ' The aliases fix the column order A–D, which the header writes and column
                ' deletions below rely on. Only ledgers whose name holds both words and whose
                ' closing balance is a debit (negative) balance are returned.
                table.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($Name Contains 'staff' And $Name Contains 'advance') And $_ClosingBalance < 0", TallyConn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                ' The connection is already open at this point, so it is closed before the method
                ' exits.
                If TallyConn IsNot Nothing Then TallyConn.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add with no arguments inserts a sheet before the current one and activates
            ' it. The rename and the QueryTable both target it through ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, )
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_AdvanceToStaff"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception

                ' A sheet with the base name already exists. The suffix is 0–999, so a second
                ' clash makes this rename throw into the outer handler, which ends the progress
                ' bar and shows the error.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_AdvanceToStaff_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try


            ' The QueryTable takes the open recordset as its source and writes the header and rows
            ' starting at A1 of the new sheet.
            Tallyadp = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=table, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' The Finally block closes the Tally connection whether Refresh succeeds or throws. A
            ' throw still reaches the outer handler afterwards.
            Try
                Tallyadp.Refresh()
            Finally
                TallyConn.Close()
                TallyConn = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' This selects the header row from A1 to the last filled cell on its right, so the
                ' "$" strip touches only header text.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$",
                                  Replacement:="",
                                  LookAt:=XlLookAt.xlPart,
                                  SearchOrder:=XlSearchOrder.xlByRows,
                                  MatchCase:=False,
                                  SearchFormat:=False,
                                  ReplaceFormat:=False)
                ' These headers are written over what the QueryTable produced. Column deletions
                ' later depend on this A–D layout.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps row 1 fixed while the sheet
                ' scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Column D is styled while it still holds Closing Balance. The style moves
                    ' with the column when B or C is deleted later.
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

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' C is deleted before B so each letter still points at its intended column.
                    ' For example, with both boxes unchecked, C goes first and Closing Balance
                    ' shifts to C. Deleting B then leaves Name in A and Closing Balance in B. In
                    ' the reverse order, Primary Group would slide into B, and deleting C would
                    ' remove Closing Balance instead.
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

                    ' An empty row 2 across A–E means the query returned no ledgers. This test
                    ' holds however many columns were deleted.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' This range is the whole sheet grid, so headers and formatting-only cells
                        ' lose their contents too.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If

                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' DisplayAlerts is left False when the method succeeds. Only the failure handler
                ' below sets it back to True.
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' Formatting failures are swallowed here without a message. The progress bar is
                ' still ended so the form is not left waiting.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Errors from sheet creation, renaming or the refresh land here, and their message is
            ' shown to the user.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
