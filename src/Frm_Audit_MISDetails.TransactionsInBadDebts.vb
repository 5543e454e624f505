' Builds an Excel worksheet listing the ledgers whose primary group or own name is Bad Debts and
' whose closing balance is not zero. The method opens an ADO connection to an ODBC data source and
' runs a query for these ledgers. A QueryTable pulls the resulting recordset into a new sheet. The
' sheet then gets fixed headers, number formatting and a filter, and columns the user has not
' ticked are removed. Each failing step either ends the progress bar and tells the user, or is
' passed over so the next step still runs.
Imports System
Imports System.Data.Odbc
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports DGVPrinterHelper
Imports System.Drawing.Printing
Imports System.Data
Imports System.Drawing
Imports System.Management


Imports GlobalVariable
Imports System.Data.OleDb



Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub TransactionsInBadDebts()
        Dim Con As Object = Nothing
        Try
            Dim _qt As Excel.QueryTable
            Dim rsPrimaryGroup As Object = Nothing

            'For 32 bit
            Try
                ' The process bitness picks the data source name: a 4-byte pointer means a 32-bit
                ' process and an 8-byte pointer means a 64-bit process, so each uses the ODBC
                ' driver that matches it.
                If IntPtr.Size = 4 Then 'For 32 bit
                    Con = CreateObject("ADODB.Connection")
                    Con.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then  'For 64 bit
                    Con = CreateObject("ADODB.Connection")
                    Con.Open("DSN=TallyODBC64_9000;")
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

            Try
                rsPrimaryGroup = CreateObject("ADODB.Recordset")
                ' A value of 3 is the ADO client-side cursor, so the rows are fetched into the
                ' recordset and not read from the server row by row.
                rsPrimaryGroup.CursorLocation = 3
                With rsPrimaryGroup
                    ' The query returns only ledgers with a nonzero balance, so a ledger whose
                    ' balance nets to 0 is left out. Its four aliased fields become columns A to D
                    ' in this order: Name, Parent, Primary Group, Closing Balance.
                    .Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($_PrimaryGroup = 'Bad Debts' Or $Name = 'Bad Debts') And $_ClosingBalance <> 0", Con, 1, 3)
                End With
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Con.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            With Globals.ThisAddIn.Application()
                .ActiveWorkbook.Sheets.Add()
                Try
                    .ActiveSheet.Name = "LL_TransInBadDebts"
                    CurrentSheetName = .ActiveSheet.Name
                Catch exp As Exception
                    ' If the name is taken, the millisecond (0 to 999) is appended, moved on past
                    ' any name already taken.
                    .ActiveSheet.Name = FreeSheetName("LL_TransInBadDebts_")
                    CurrentSheetName = .ActiveSheet.Name
                End Try
                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The QueryTable takes the open recordset as its source and writes it with its
                ' top-left cell at A1. Refresh copies the rows into the sheet, so the connection
                ' can only be closed after Refresh has run.
                _qt = .Worksheets(.ActiveSheet.index).QueryTables.Add(Connection:=rsPrimaryGroup, Destination:=.Worksheets(.ActiveSheet.index).Range("A1"))
                With _qt
                    cDs = New DataSet
                    Call _qt.Refresh()
                End With

                Con.Close()

                Con = Nothing
                Try
                    .DisplayAlerts = False
                    .Cells(1, 1).select
                    .ActiveSheet.Range(.Selection, .Selection.End(Excel.XlDirection.xlToRight)).Select
                    ' Every "$" in the header row, from A1 to the last filled cell on its right,
                    ' is removed. The four headers are then written again explicitly, so they stay
                    ' the same whatever the query returned as field names.
                    .Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    .Cells(1, 1).value = "Name"
                    .Cells(1, 2).value = "Parent"
                    .Cells(1, 3).value = "Primary Group"
                    .Cells(1, 4).value = "Closing Balance"
                    .ActiveSheet.Tab.ColorIndex = 33
                    .ActiveSheet.Columns.AutoFit
                    .ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    .ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    .ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    .ActiveSheet.Rows(2).Select
                    ' Row 2 is selected before freezing, so the freeze falls just above it and the
                    ' header row stays in view while scrolling.
                    .ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    .ActiveSheet.Cells(1, 1).Select
                    .ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .ActiveSheet.cells(1, 1).EntireRow.Font.Bold = True

                    .ActiveSheet.Columns.AutoFit
                    Try
                        .ActiveSheet.Columns("D:D").EntireColumn.Select
                        ' Column D holds Closing Balance, so it gets the Comma number style and
                        ' right alignment.
                        .Selection.Style = "Comma"
                        .Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception

                    End Try
                    Try
                        .Range("A1").Select
                        .Selection.AutoFilter()
                    Catch ex As Exception

                    End Try
                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    Try
                        .DisplayAlerts = False
                        ' C is deleted before B on purpose. If B were deleted first, Primary Group
                        ' would move into B and Closing Balance into C, and the next delete would
                        ' then remove the balance column.
                        If Not Chk_PrimaryGroup.Checked Then .ActiveSheet.Columns("C:C").Delete()
                        If Not Chk_Parent.Checked Then .ActiveSheet.Columns("B:B").Delete()
                        .ActiveSheet.Range("A1").Select
                    Catch ex As Exception

                    End Try
                    Try
                        ' An empty row 2 means the query returned no ledgers. The whole sheet is
                        ' then cleared, leaving only a "No Records Found" message.
                        If .ActiveSheet.Cells(2, 1).Value = Nothing And .ActiveSheet.Cells(2, 2).Value = Nothing And .ActiveSheet.Cells(2, 3).Value = Nothing And .ActiveSheet.Cells(2, 4).Value = Nothing And .ActiveSheet.Cells(2, 5).Value = Nothing Then
                            .ActiveSheet.Range("A1:XFD1048576").Select()
                            .Selection.ClearContents()
                            .ActiveSheet.cells(1, 1).Value = "No Records Found"
                            .ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception

                    End Try

                    .ActiveSheet.cells(1, 1).select
                    .DisplayAlerts = False
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            End With

        Catch ex As Exception
            ' The connection may still be open if the failure happened before it was closed. An
            ' error while closing it here is ignored so that the user still sees the original
            ' message.
            If Con IsNot Nothing Then
                Try
                    Con.Close()
                Catch
                End Try
            End If
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End Try
    End Sub
End Class
