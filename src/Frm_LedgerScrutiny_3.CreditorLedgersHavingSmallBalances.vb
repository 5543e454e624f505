' Builds a worksheet of creditor ledgers whose closing balance lies strictly between 1 and 1000,
' read over ODBC through late-bound ADO objects. The single routine opens a connection, runs the
' query, moves the recordset onto a new sheet through an Excel QueryTable, then closes both ADO
' objects and formats the result. Failures to connect or query show a message box and return
' early, while the many formatting steps sit in their own empty catches, so one failing step does
' not stop the rest.
Imports System.Data.OleDb
Imports Newtonsoft.Json.Linq
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub CreditorLedgersHavingSmallBalances()
        Dim cnn As Object = Nothing
        Try
            processThread.Show("Loading Creditor Ledgers having Small balances Results...Please Wait")
            Dim objQueryTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim rst As Object = Nothing
            Dim i As Integer
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN picked
            ' matches the bitness of the host process.
            If (IntPtr.Size = 4) Then
                Try
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    Call EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            ElseIf (IntPtr.Size = 8) Then
                Try
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC64_9000;")

                Catch ex As Exception
                    Call EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            End If
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            ' Set here but not read again in this routine.
            i = 1
            Try
                rst = CreateObject("ADODB.Recordset")
                ' 3 is the ADO client-side cursor value, and the open below passes 1 (keyset
                ' cursor) and 3 (optimistic locking).
                rst.CursorLocation = 3
                ' Both balance bounds are strict: a closing balance of 500 is kept, while 1, 1000
                ' and 0.5 are all left out. The group test matches the text 'Sundry Creditors'
                ' exactly.
                rst.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [Primary Group],$_ClosingBalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors' And ($_ClosingBalance > 1 And $_ClosingBalance < 1000)", cnn, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                Call EndProgressBar()
                cnn.Close()
                cnn = Nothing
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel rejects a name already used in the workbook, so the fallback adds the
                ' current millisecond, giving a name such as CreditorsHavingSmallBals_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "CreditorsHavingSmallBals"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "CreditorsHavingSmallBals" & "_" & Now.Millisecond
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception

            End Try


            ' The QueryTable is bound to the open recordset and writes field names into row 1 with
            ' data from row 2 down.
            objQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh reads the recordset, so the recordset and connection can only be closed
            ' after this call returns.
            objQueryTable.Refresh()
            rst.Close()
            rst = Nothing
            cnn.Close()
            cnn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' Strips any "$" left in the header cells from the first cell rightwards; the four
                ' labels written next then replace the headers outright.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                         SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before freezing keeps the header row fixed while the data
                ' scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Try
                    ' Columns A to C hold text and are left-aligned, while column D holds the
                    ' balance and gets right alignment and the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft


                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Turning on AutoFilter from A1 applies filter buttons to the header row of
                    ' the contiguous block.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try

                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' An empty row 2 in columns A to E means the query returned no rows, so the
                    ' sheet is cleared down to its last cell and left holding only a "No Records
                    ' Found" notice.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                Call EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            Call EndProgressBar()
            ' State 1 is the ADO open state, so the close is skipped when the connection never
            ' opened or is already closed.
            If cnn IsNot Nothing AndAlso cnn.State = 1 Then cnn.Close()
            cnn = Nothing
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs after a normal finish and after the outer catch; the early Exit Sub branches return
        ' before reaching it and call EndProgressBar instead.
        processThread.Close()
    End Sub


End Class
