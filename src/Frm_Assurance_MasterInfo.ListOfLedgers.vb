' Reads every ledger of the company open in Tally over ODBC through late-bound ADO and writes the
' list to a new worksheet in the active Excel workbook through a QueryTable. The connection opens
' first, then the recordset query runs, and only after both succeed is a sheet added, named,
' filled from A1 and formatted. If connecting or querying fails, a message is shown,
' ScreenUpdating is turned back on and the method exits before any sheet is made. It sets the
' shared fields GFName, Deleted_ShtName1, cDs and LedgersCnt.
Imports System.Net.Http.Headers
Imports System.Runtime.InteropServices.ComTypes
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub ListOfLedgers()
        ' Declared outside the outer Try so its Catch can still close a connection left open by a
        ' later failure.
        Dim cn As Object = Nothing
        Try
            Dim rs As Object
            Dim qt As Excel.QueryTable
            Dim C1 As Integer
            cn = Nothing : rs = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is chosen
                ' to match the bitness of the running Excel process.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Any exception from HttpReplace is swallowed, so it never stops the export.
                HttpReplace()
            Catch ex As Exception
            End Try
            C1 = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient; the Open arguments 1 and 3 below are adOpenKeyset and
                ' adLockOptimistic.
                rs.CursorLocation = 3
                ' Each Tally field is aliased to a readable column name, though the header row is
                ' overwritten again after the refresh.
                rs.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group], $_ClosingBalance as [ClosingBalance] From  ListofAllLedgers", cn, 1, 3)
            Catch ex As Exception
                If cn IsNot Nothing Then cn.Close()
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
            ' The added sheet becomes the active one, which is why every later step works through
            ' ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name

            Catch ex As Exception
                ' Renaming fails when a sheet of that name already exists, so the current
                ' millisecond (0 to 999) is appended, giving a name such as ListofLedgers_457.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers" & "_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh runs the recordset query and writes its header row and data into the sheet
            ' starting at A1.
            qt.Refresh()
            cn.Close()
            cn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                ' Removes any "$" from row 1, from A1 to the last cell before the first gap to its
                ' right.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, _
                    SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)

                ' Fixed labels then replace the headers for the four queried columns.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' With row 2 selected, freezing panes keeps row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Empty cells in A2 to E2 mean the query returned no ledgers, so the whole
                    ' sheet is cleared and a single message is left in A1.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                ' The count includes the header row, so 250 ledgers give 251, and an empty result
                ' gives 1.
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' State 0 is adStateClosed, so only a connection that is still open gets closed.
            If cn IsNot Nothing AndAlso cn.State <> 0 Then cn.Close()
        End Try

    End Sub

End Class
