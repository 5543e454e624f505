' Lists the ledgers whose primary group is Sundry Creditors and whose closing balance is below
' zero, reading them from an ODBC data source through ADO, and writes them to a new Excel sheet. A
' connection is opened first and a recordset is opened over it, and a failure at either step shows
' a message and leaves before any sheet exists. A query table then copies the recordset into the
' new active sheet, and the connection is closed once the rows are in. After that the sheet is
' formatted, rows with a positive balance are removed, optional columns are dropped according to
' two checkboxes, and an empty result becomes a "No Records Found" sheet.
Imports System
Imports System.Management
Imports System.Data
Imports System.Drawing.Printing

Imports System.Data.OleDb
Imports System.Net.Mail
Imports System.Security
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' There are three layers of error handling. Connection and query failures show a fixed message
    ''' and exit. Formatting failures after the copy only end the progress bar. Any other failure
    ''' reaches the outer handler, which shows the exception text.
    ''' </summary>
    Private Sub AdvanceToSuppliers()
        ' This is declared outside the outer Try so the outer handler can still close it. It is
        ' reset to Nothing after a normal close, so that handler skips a second Close.
        Dim oConvAdvancesToSuppliers As Object = Nothing
        Try
            Dim CTableadvanceSupplier As Microsoft.Office.Interop.Excel.QueryTable
            Dim oRecsetAdvancesToSuppliers As Object = Nothing
            Dim Colcount As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN opened
                ' matches the process bitness.
                If IntPtr.Size = 4 Then
                    oConvAdvancesToSuppliers = CreateObject("ADODB.Connection")
                    ' Open throws when the data source cannot be reached, and the handler below
                    ' turns that into the message to open the company first.
                    oConvAdvancesToSuppliers.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oConvAdvancesToSuppliers = CreateObject("ADODB.Connection")
                    oConvAdvancesToSuppliers.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' The progress bar is ended before the message box, and screen updating is turned
                ' back on, because Exit Sub skips the rest of the method.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Each HttpReplace call is wrapped in an empty handler, so a failure in it never
                ' stops the extraction.
                HttpReplace()
            Catch ex As Exception
            End Try
            Colcount = 1
            Try
                oRecsetAdvancesToSuppliers = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, a client-side cursor; the 1 and 3 below are adOpenKeyset and
                ' adLockOptimistic.
                oRecsetAdvancesToSuppliers.CursorLocation = 3
                ' The data source does the filtering. The four aliases come back in this order as
                ' columns A to D, and the later code relies on Closing Balance being column D.
                oRecsetAdvancesToSuppliers.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors' And $_ClosingBalance < 0", oConvAdvancesToSuppliers, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection is already open at this point, so it is closed before leaving.
                oConvAdvancesToSuppliers.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' The added sheet becomes the active sheet, and every ActiveSheet call below targets
            ' it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws when a sheet of that name already exists. The fallback takes a
                ' name from FreeSheetName built on the same prefix. CurrentSheetName keeps
                ' whichever name the sheet ended up with.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_AdvancesToSuppliers"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = FreeSheetName("LL_AdvancesToSuppliers_")
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The query table reads from the open recordset, so the connection is closed only
            ' after Refresh has pulled the rows.
            CTableadvanceSupplier = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRecsetAdvancesToSuppliers, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            CTableadvanceSupplier.Refresh()
            ' Refresh has copied the rows by this point, so the connection is no longer needed.
            oConvAdvancesToSuppliers.Close()
            oConvAdvancesToSuppliers = Nothing
            Try
                ' Alerts are switched off so the row and column deletions below run without
                ' confirmation prompts.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This covers the header row from A1 to the last filled cell on its right, and the
                ' "$" field prefixes are stripped there.
                Dim rng As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                rng.Select
                With Globals.ThisAddIn.Application.Selection
                    .Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:= _
                        Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                End With

                ' Row 1 is overwritten with fixed labels, so the header text does not depend on
                ' what the "$" replacement left behind.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps the header row fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' Row 1 is centred after the whole used range was set to top and left alignment,
                ' so the header row overrides that earlier setting.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                ' Autofit runs again because bold header text can be wider than the text measured
                ' at the first autofit.
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Column D holds the closing balance, so it gets comma number format and right
                    ' alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' On a freshly added sheet there is no filter yet, so this call turns
                    ' AutoFilter on for the region around A1.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception
                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Dim MyVar As Integer
                Try
                    ' The used row count includes the header, so rows 2..MyVar are every data row;
                    ' e.g. 51 used rows give "2:51".
                    MyVar = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    ' With the filter showing only rows whose column D is above zero, deleting the
                    ' selected data rows removes just those visible rows. ShowAllData then shows
                    ' the rows that were kept. Any failure in these steps is ignored and the sheet
                    ' keeps all its rows.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & MyVar & "").Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & MyVar & "").AutoFilter(Field:=4, Criteria1:=">0", Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B. Deleting B first would shift Primary
                    ' Group into B and leave Closing Balance in C.
                    If Chk_PrimaryGroup.Checked = False Then
                        ' An unticked Primary Group box removes column C. An unticked Parent box
                        ' removes column B. With both unticked, only Name and Closing Balance
                        ' remain, in A and B.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception
                End Try

                Try
                    ' An empty row 2 means no data rows remain under the header. Five columns are
                    ' checked because the column count varies with the deletions above.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 is the whole worksheet grid, so the header is cleared too
                        ' before the message is written.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        ' The message is written to A1 after the whole sheet has been cleared, so
                        ' it is the only content left on the sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure leaves the sheet as it was when the error happened. Alerts
                ' are restored here and no message is shown.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' This handler catches failures from adding the sheet, adding the query table or
            ' refreshing it. The connection is closed only if it has not been released already.
            If oConvAdvancesToSuppliers IsNot Nothing Then oConvAdvancesToSuppliers.Close()
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


End Class
