' Lists Tally debtor ledgers whose opening balance equals their closing balance, whose cash inflow
' or outflow is zero, and whose closing balance is not zero, and writes them to a new formatted
' Excel worksheet. It opens an ADODB connection to Tally's ODBC DSN, runs the query into a
' recordset, adds a sheet, and binds a QueryTable to that recordset. It then refreshes the
' QueryTable, closes the connection and formats the sheet. If the connection or query fails, a
' message is shown and the routine exits; most later formatting steps swallow their own errors so
' the remaining steps still run.
Imports Microsoft.Office.Interop
Imports System.Data
Imports WINCER_PF
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub Debtors_OpeningBalanceAndCashlnOutFlow()
        Dim xlsQryTbl As Excel.QueryTable
        Dim Cn As Object

        Try
            processThread.Show("Loading Debtors OB and Cash In&Out Flow Results...Please Wait")

            Dim rs As Object
            Try
                ' Picks the DSN by process bitness: a 4-byte pointer means a 32-bit process and
                ' uses TallyODBC_9000, while an 8-byte pointer uses the 64-bit DSN
                ' TallyODBC64_9000.
                If IntPtr.Size = 4 Then
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Cn = CreateObject("ADODB.Connection")
                    Cn.Open("DSN=TallyODBC64_9000;")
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

            Dim xConstant As Integer = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' A client-side cursor (3) lets the QueryTable read the whole recordset once it
                ' has been opened.
                rs.CursorLocation = 3
                ' Example: a ledger under a Debtors primary group with opening 5000, closing 5000
                ' and inflow 0 is listed, but the same ledger with closing 0 is excluded by the
                ' last condition.
                rs.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$OpeningBalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup Contains 'Debtors' And ($OpeningBalance = $_ClosingBalance) And ($_CashInFlow = 0 Or $_CashOutFlow = 0) And $_ClosingBalance <> 0", Cn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                Cn.Close()
                Cn = Nothing
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add activates the new sheet, so every later ActiveSheet reference points at
            ' it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Renaming fails if a sheet with this name already exists, so the fallback appends the
            ' current millisecond (0–999) to make a different name.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_DebtorsOBCashInOutFlow"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_DebtorsOBCashInOutFlow_" & Now.Millisecond
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The destination is A1 of the active sheet, so the query's field names land in row 1
            ' and the data starts in row 2.
            xlsQryTbl = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh copies the recordset rows into the sheet, and only after that is the
            ' connection closed.
            xlsQryTbl.Refresh(Reflection.Missing.Value)
            Cn.Close()
            Cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects from A1 to the last contiguous filled cell on the right, so the "$"
                ' removal below touches only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
                Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                ReplaceFormat:=False)

                ' The four headers are then written explicitly, matching the column order of the
                ' query's SELECT.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Columns A to C hold text and are left-aligned, while column D holds the
                    ' amount and gets right alignment and the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()

                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' Turns on AutoFilter for the region around A1, which is the header row plus
                    ' the data.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' Empty cells in A2 through E2 mean the query returned no rows. In that case
                    ' the entire grid (A1:XFD1048576) is cleared and replaced with a single
                    ' message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' On success DisplayAlerts stays off; only the catch below turns it back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            If Cn IsNot Nothing Then
                Try
                    Cn.Close()
                Catch
                End Try
                Cn = Nothing
            End If
            EndProgressBar()
        End Try
        ' Reached after normal completion or after the outer catch, closing the progress display
        ' shown at the start.
        processThread.Close()
    End Sub
End Class
