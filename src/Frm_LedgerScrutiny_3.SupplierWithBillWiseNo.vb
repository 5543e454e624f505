' Pulls from Tally over ODBC the ledgers whose parent is Sundry Creditors and whose bill-wise
' tracking is off, and writes them to a new sheet in the active Excel workbook. The method opens
' an ADODB connection, opens a recordset on it, and binds that recordset to a QueryTable on a new
' sheet. It refreshes the table, closes the recordset and connection, and then formats the sheet.
' It cleans the headers, freezes the top row, adds an AutoFilter and calls the shared harmonising
' helpers. If no rows come back, the sheet is replaced by a "No Records Found" note.
Imports System.Windows.Forms
Imports Excel = Microsoft.Office.Interop.Excel
Imports XCEL = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Drawing.Color

Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

#Region "Suppliers With Bill Wise No"

    ''' <summary>
    ''' Connection or query failures show a prompt to open Tally and return early after calling
    ''' EndProgressBar; other errors reach the outer handler and are shown as a message.
    ''' </summary>
    Private Sub SupplierWithBillWiseNo()
        Try
            WINCER_PF.processThread.Show("Loading Suppliers Where Bill Wise No Results...Please Wait")
            Dim excelTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim Oconnect As Object = Nothing
            Dim Orecordset As Object = Nothing
            Dim i As Integer
            'open tally 
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running process. For any other size Oconnect stays
                ' Nothing and the recordset open below fails.
                If IntPtr.Size = 4 Then ' 32-bit system
                    Oconnect = CreateObject("ADODB.Connection")
                    Oconnect.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then '64-bit system
                    Oconnect = CreateObject("ADODB.Connection")
                    Oconnect.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' Any exception from HttpReplace is swallowed here and at each later call, so it
            ' cannot abort the export.
            Try : HttpReplace() : Catch ex As Exception : End Try
            i = 1
            Try
                Orecordset = CreateObject("ADODB.Recordset")
                ' The value 3 is adUseClient, a client-side cursor. Open's 1 and 3 are
                ' adOpenKeyset and adLockOptimistic.
                Orecordset.CursorLocation = 3
                ' Tally field names take a "$" prefix. Both filters are exact string matches, so
                ' only ledgers directly under Sundry Creditors with IsBillWiseOn = 'No' are
                ' returned.
                Orecordset.Open("Select $Name As [Name],$Parent As [Parent] From ListofAllLedgers Where $Parent = 'Sundry Creditors' And $IsBillWiseOn = 'No'", Oconnect, 1, 3)
                Try : HttpReplace() : Catch ex As Exception : End Try
            Catch ex As Exception
                ' The connection opened above is closed before exiting, because the recordset
                ' failed.
                Try : Oconnect.Close() : Catch : End Try
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try : HttpReplace() : Catch ex As Exception : End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "SuppliersWithBillWiseNo"
            Catch ex As Exception
                ' Renaming fails if a sheet already has that name, so the current millisecond
                ' (0–999) is appended, e.g. "SuppliersWithBillWiseNo_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "SuppliersWithBillWiseNo" & "_" & Now.Millisecond
            End Try

            Try : Delimiters() : Catch ex As Exception : End Try

            ' Both the worksheet and the destination A1 are looked up by the active sheet's index,
            ' so the table lands on the sheet just added.
            excelTable = (Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Orecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")))

            cDs = New DataSet

            Try
                ' Refresh copies the recordset rows onto the sheet. The Finally block closes the
                ' recordset and connection even if Refresh throws.
                excelTable.Refresh()
            Finally
                Try : Orecordset.Close() : Catch : End Try
                Try : Oconnect.Close() : Catch : End Try
            End Try
            Oconnect = Nothing

            ' Remove Header
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This selects from A1 to the last contiguous filled header cell to the right. The
                ' "$" replace is limited to that header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XCEL.XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XCEL.XlLookAt.xlPart, _
            SearchOrder:=XCEL.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
            ReplaceFormat:=False)
                ' The header text is set explicitly after the replace, so the first two headers
                ' read Name and Parent whatever Refresh wrote.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XCEL.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XCEL.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XCEL.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes places the freeze line just under the header
                ' row.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XCEL.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XCEL.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:B2").Select
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XCEL.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try

                ' Hormonise 
                Try : HormoniseColName() : HormoniseWorksheetName() : Catch ex As Exception : End Try
                Try
                    ' When the first five cells of row 2 are all empty, no data rows were written.
                    ' The whole sheet grid, A1 through XFD1048576, is then cleared and replaced by
                    ' a single message in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Errors not caught by the inner handlers, such as a failure adding the sheet or
            ' refreshing the table, are shown to the user here.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This closes the progress window shown at the start. It runs after both the normal path
        ' and the outer handler, but the early Exit Sub paths skip it.
        WINCER_PF.processThread.Close()
    End Sub

#End Region

End Class
