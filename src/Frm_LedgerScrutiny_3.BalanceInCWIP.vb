' Reads the closing balance of the Tally ledger named 'Capital Work in Progress' over ODBC and
' writes it to a new Excel worksheet as a formatted report. BalanceInCWIP opens an ADODB
' connection, queries the ledger, and binds the recordset to an Excel QueryTable on a freshly
' added sheet. It then rewrites the headers, aligns and styles the columns, freezes the header row
' and adds a filter. The progress window shown at the start is dismissed either by
' processThread.Close or, on the early-exit error paths, by EndProgressBar. When the query returns
' no row, the sheet is emptied and shows "No Records Found".
Imports System.Drawing.Configuration
Imports WINCER_Tab.CustomTabControl
Imports System.Net.Mail
Imports iTextSharp.text.pdf
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub BalanceInCWIP()
        Dim objConnection As Object = Nothing
        Try
            processThread.Show("Loading Balance In Capital Work In Progress Results...Please Wait")
            Dim objRecordSet As Object = Nothing
            Dim objCmd As Microsoft.Office.Interop.Excel.QueryTable
            Dim n As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN chosen
                ' must match the bitness of the running process. Any failure to open is reported
                ' as Tally not being open, and screen updating is turned back on before leaving.
                If IntPtr.Size = 4 Then '32 Bit 
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then '64 bit
                    objConnection = CreateObject("ADODB.Connection")
                    objConnection.Open("DSN=TallyODBC64_9000;")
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
            n = 1
            Try
                objRecordSet = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is ADO's client-side cursor. In the Open call, 1 and 3 are the
                ' keyset cursor type and optimistic locking.
                objRecordSet.CursorLocation = 3
                ' Tally field names carry a "$" prefix and are aliased to plain column names. A
                ' ledger whose closing balance is zero is filtered out, so it yields no row and
                ' ends in the "No Records Found" branch below.
                objRecordSet.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$_ClosingBalance As [ClosingBalance] From Ledger Where $Name = 'Capital Work in Progress' And $_ClosingBalance <> 0", objConnection, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The connection was opened above, so it is closed here before exiting to avoid
                ' leaving it open when the recordset query fails.
                EndProgressBar()
                If objConnection IsNot Nothing Then objConnection.Close()
                objConnection = Nothing
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Sheet names must be unique within a workbook, so if "Bal_CapitalWIP" already exists
            ' the rename throws. The name then gets the current millisecond appended, e.g.
            ' "Bal_CapitalWIP_417".
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Bal_CapitalWIP"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Bal_CapitalWIP" & "_" & Now.Millisecond
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The recordset is used as the QueryTable's data source, and A1 is the destination.
            ' The QueryTable has the field names in its first row and the data below it.
            objCmd = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            objCmd.Refresh()
            ' The connection is closed only after Refresh has copied the recordset's rows into the
            ' sheet.
            objConnection.Close()
            objConnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the contiguous header cells from A1 rightwards and strips any "$" from
                ' them. The next four lines then overwrite the headers explicitly, showing
                ' ClosingBalance as "Amount".
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes makes the freeze fall just below the
                ' header row, so row 1 stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Columns A to C, which hold the text fields, are left-aligned. Column D is
                    ' right-aligned and given the Comma style so the balances display as numbers.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try
                Try
                    ' Turns on AutoFilter for the header row starting at A1. Any error here is
                    ' ignored so that the remaining formatting still runs.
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
                    ' An empty row 2 means the query returned no ledger, since data starts right
                    ' under the header. Empty cells compare equal to Nothing, so all five checks
                    ' pass only when the first five cells of row 2 are blank.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 spans the whole worksheet grid, so the header row is
                        ' cleared as well before the message is written.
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
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Any error not caught by an inner block ends up here, and its own message is shown
            ' rather than the Tally-not-open text.
            EndProgressBar()
            If objConnection IsNot Nothing Then objConnection.Close()
            objConnection = Nothing
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This line runs after normal completion and after the outer catch. The two Exit Sub paths
        ' above skip it and rely on EndProgressBar instead.
        processThread.Close()
    End Sub

End Class
