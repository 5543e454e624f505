' Pulls each ledger's name, parent and primary group from an ODBC data source into a new worksheet
' and formats it as a readable list. It opens an ADODB connection, then a recordset, and binds
' that recordset to an Excel QueryTable on a newly added sheet. A refresh of the QueryTable writes
' the rows, after which both COM objects are closed. The module-level GFName, Deleted_ShtName, cDs
' and LedgersCnt are set for use by other code in the class. If the connection or query fails, the
' progress bar is ended, a message is shown and the method exits.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub AddingListOfLedgers()
        ' Alerts and screen updating stay off for the whole run; the early-exit paths turn
        ' ScreenUpdating back on but leave DisplayAlerts as it is.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Dim Conobj As Object = Nothing
        Dim Recobj As Object = Nothing
        Try
            Dim Final_Qry1 As Excel.QueryTable

            Try


                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the host Excel process; any other size leaves Conobj as
                ' Nothing.
                If IntPtr.Size = 4 Then
                    Conobj = CreateObject("ADODB.Connection")
                    Conobj.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conobj = CreateObject("ADODB.Connection")
                    Conobj.Open("DSN=TallyODBC64_9000;")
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
            Dim NoofCols As Integer = 1
            Try
                Recobj = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient, and the 1, 3 passed to Open are adOpenKeyset
                ' and adLockOptimistic, so the whole result set is held on the client side.
                Recobj.CursorLocation = 3
                Recobj.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup] From ListofAllLedgers", Conobj, 1, 3)
            Catch ex As Exception
                If Conobj IsNot Nothing Then Conobj.Close()
                Conobj = Nothing
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "List of Ledgers"
            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference targets
            ' it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' If the name is already taken, Excel raises an error and the sheet gets the current
            ' millisecond appended instead, e.g. ListofLedgers_347; Deleted_ShtName records
            ' whichever name was kept.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception

                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers_" & Now.Millisecond
                Deleted_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is anchored at A1, so the field headers land in row 1 and the ledgers
            ' start in row 2.
            Final_Qry1 = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Recobj, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh copies the recordset rows onto the sheet; only after that are the recordset
            ' and connection closed and released.
            Final_Qry1.Refresh()
            Recobj.Close()
            Recobj = Nothing
            Conobj.Close()
            Conobj = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the contiguous header cells from A1 rightward and strips any $ from
                ' them; the next three lines then set A1:C1 to fixed header names.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes row 1, so the headers stay
                ' visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' UsedRange includes the header row, so a sheet holding 500 ledgers gives
                ' LedgersCnt = 501.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception

            End Try
        Catch ex As Exception
            ' Any other error ends the progress bar, shows the exception text, and closes the
            ' connection while ignoring any failure from that close.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Try
                If Conobj IsNot Nothing Then Conobj.Close()
            Catch ex2 As Exception

            End Try
            Conobj = Nothing
            Recobj = Nothing
        End Try
    End Sub
End Class
