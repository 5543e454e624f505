' Pulls Sundry Debtors ledgers whose closing balance lies strictly between 1 and 1000 from Tally
' over ODBC, and lays them out on a new Excel worksheet. The progress window opens first, then the
' connection and recordset. A new sheet is added and named, and a QueryTable bound to the
' recordset copies the rows into it. The connection is then closed and the header, alignment,
' number style, filter and frozen pane are set. Every step after the sheet is added works on
' Globals.ThisAddIn.Application.ActiveSheet, so it relies on the new sheet staying active.
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Windows.Forms.DataGridView
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Word
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Security
Imports System.Security.Cryptography
Imports Microsoft.Win32
Imports Microsoft.Office.Tools.Ribbon
Imports System.Management
Imports System.Windows.Forms
Imports System.Data.OleDb.OleDbParameterCollection
Imports System.Net.Mail
Imports System.Data.Odbc.OdbcConnection
Imports WINCER_PF

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub DebtorLedgersHavingSmallBalances()

        Dim TummyTallyQTB As Microsoft.Office.Interop.Excel.QueryTable
        Dim tummyTallycon = Nothing
        Try
            processThread.Show("Loading Debtor Ledgers having Small balances Results...Please Wait")

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running Office process.
                If IntPtr.Size = 4 Then ' 32-bit
                    tummyTallycon = CreateObject("ADODB.Connection")
                    tummyTallycon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then ' 64-bit
                    tummyTallycon = CreateObject("ADODB.Connection")
                    tummyTallycon.Open("DSN=TallyODBC64_9000;")
                End If


            Catch ex As Exception
                ' Any failure to open the connection is reported as Tally not running, and the
                ' method leaves before any sheet is created.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()


            Catch ex As Exception

            End Try


            Dim GvarRecCnt As Int32 = 1
            Dim tummyTrev
            Try
                tummyTrev = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor location; the Open call below passes cursor type
                ' 1 (keyset) and lock type 3 (optimistic).
                tummyTrev.CursorLocation = 3
                ' Both bounds are strict: a balance of 999.99 is kept, while exactly 1, exactly
                ' 1000 and anything at or below 1 are dropped.
                tummyTrev.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [Primary Group],$_ClosingBalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And ($_ClosingBalance > 1 And $_ClosingBalance < 1000)", tummyTallycon, 1, 3)
                Try
                    HttpReplace()


                Catch ex As Exception

                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Try
                    ' Close may throw on a connection that never opened, so it is wrapped and its
                    ' error ignored.
                    tummyTallycon.Close()
                Catch
                End Try
                tummyTallycon = Nothing
                Exit Sub
            End Try
            Try
                HttpReplace()


            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active, which is what the later ActiveSheet calls
            ' depend on.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_DebtLedgersBal1000"

            Catch ex As Exception

                ' Renaming fails if a sheet with this name already exists, so a millisecond suffix
                ' of 0 to 999 is appended, e.g. LL_DebtLedgersBal1000_347. A clash on that name
                ' too would throw into the outer handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_DebtLedgersBal1000_" & Now.Millisecond

            End Try

            Try
                Delimiters()

            Catch ex As Exception

            End Try

            ' The QueryTable takes the open recordset as its source and writes from A1. No rows
            ' move until Refresh runs, which is why the connection is closed only after it.
            TummyTallyQTB = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=tummyTrev, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            TummyTallyQTB.Refresh()
            tummyTallycon.Close()
            tummyTallycon = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Strips the "$" that Tally field names leave in the header cells, from A1
                ' rightward to the last contiguous filled cell.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The headers are then set explicitly, with "PrimaryGroup" written without the
                ' space used in the SQL alias.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"


                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before turning on FreezePanes freezes exactly row 1, the header.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Column D holds the closing balances, so it is right-aligned and given the
                    ' Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try

                    ' Failures in these helpers are swallowed so that the sheet is still finished
                    ' and the no-records check still runs.
                    HormoniseColName()
                    HormoniseWorksheetName()

                Catch ex As Exception
                End Try

                Try

                    ''Here, if no records found, then blank space removed and No Records Found displayed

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
                ' A formatting error leaves the fetched data on the sheet. Only the progress bar
                ' is ended and alerts are turned back on.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' Handles errors not caught above, such as a failed refresh. It closes the connection
            ' only if one still exists and shows the raw exception text.
            EndProgressBar()
            Try
                If tummyTallycon IsNot Nothing Then tummyTallycon.Close()
            Catch
            End Try
            tummyTallycon = Nothing
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Reached on success and after the outer handler. The two early Exit Sub paths for a
        ' failed connection or query return before this line.
        processThread.Close()

    End Sub

End Class
