' Lists Tally stock items whose closing quantity is zero or negative on a new Excel worksheet, for
' audit review. It opens a late-bound ADO connection through a Tally ODBC DSN picked by process
' bitness. It then reads name, parent, closing balance and closing value of every stock item and
' copies them to the new sheet through a QueryTable at A1. The connection and recordset are closed
' as soon as that copy ends, so every later step works only on worksheet cells. The sheet is
' formatted, two AutoFilter passes delete rows with blank or positive quantity, and an empty
' result is replaced by a "No Records Found" note.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.IO.File
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Color
Imports System.Net.Dns
Imports System.Management
Imports System.Runtime.Remoting
Imports System.Security.Principal
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Mime.MediaTypeNames
Imports System.Data.SqlClient
Imports System.Globalization.CultureInfo
Imports Newtonsoft.Json
Imports System.Windows.Forms

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any error not caught by an inner block reaches the outer Catch, which shows its message and
    ''' restores screen updating.
    ''' </summary>
    Private Sub StockOBCBWithZeroBalances()
        'Internal and External audit required to verify the items in which there is no Stock closing balance
        Try
            Dim NewQryTable As QueryTable
            Dim odbcConnection As Object = Nothing
            Dim RecordSet As Object = Nothing
            Dim k As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN opened
                ' matches the bitness of the host process.
                If IntPtr.Size = 4 Then
                    '32-Bit
                    odbcConnection = CreateObject("ADODB.Connection")
                    odbcConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    '64-Bit
                    odbcConnection = CreateObject("ADODB.Connection")
                    odbcConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Nothing has been created yet, so the routine only restores the progress bar and
                ' screen updating before leaving.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Errors from HttpReplace are swallowed here and at each later call, so it never
                ' stops the export.
                HttpReplace()
            Catch ex As Exception
            End Try
            k = 1
            Try
                'Execute an SQL query to ODBC data source via DBQ. Populate the recordset.
                RecordSet = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so rows are held in a client-side cursor; the 1 and 3 passed
                ' to Open are adOpenKeyset and adLockOptimistic.
                RecordSet.CursorLocation = 3
                ' The aliases name the four columns the QueryTable writes to row 1.
                RecordSet.Open("Select $Name as [Name], $Parent as [Parent], $_ClosingBalance as [Quantity], $_ClosingValue as [Value] From StockItem", odbcConnection, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection is already open at this point, so it is closed before leaving.
                odbcConnection.Close
                odbcConnection = Nothing
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ' The new sheet becomes the active sheet, and every later ActiveSheet and Selection
            ' call depends on it staying active.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_StockOBCBWithCrZeroBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming fails when a sheet with that name already exists, so the current
                ' millisecond is appended, for example "LL_StockOBCBWithCrZeroBal_427", 29
                ' characters, within Excel's 31-character limit.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_StockOBCBWithCrZeroBal_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Try
                ' The recordset itself is passed as the QueryTable connection, and the destination
                ' is A1 of the new sheet.
                NewQryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=RecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New Data.DataSet
                ' Refresh copies the rows into the sheet, so it must run before the Finally block
                ' closes the recordset.
                NewQryTable.Refresh()
            Finally
                ' Runs whether or not Refresh succeeded; a Refresh error still reaches the inner
                ' Catch after the cleanup.
                RecordSet.Close
                RecordSet = Nothing
                odbcConnection.Close
                odbcConnection = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                ' Only the header row, from A1 across to the last contiguous filled cell, is
                ' searched.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Fixed headers are written over whatever the query produced, so the filters below
                ' can rely on Quantity being column C (field 3).
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Quantity"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Value"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' Selecting row 2 before freezing panes keeps the header row visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    ' Value gets the Comma number style, while Quantity in column C is only
                    ' right-aligned.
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
                ' UsedRange starts at row 1 here, so its row count is the last row; a header plus
                ' 10 items gives 11.
                Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastRow & "").Select
                    ' Criteria "=" matches blank Quantity cells; deleting rows 2 to the last row
                    ' under the filter removes the visible rows, and ShowAllData then lifts the
                    ' filter.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & lastRow & "").AutoFilter(Field:=3, Criteria1:="=", Operator:=XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception
                End Try

                Try
                    ' Recounted because the first pass may have shrunk the sheet.
                    Dim lastRow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastRow1 & "").Select
                    ' Removes positive quantities, so of items with Quantity blank, 5, 0 and -2,
                    ' only 0 and -2 remain.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & lastRow1 & "").AutoFilter(Field:=3, Criteria1:=">0", Operator:=XlAutoFilterOperator.xlAnd)
                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception
                End Try

                Try
                    ' An empty row 2 means the two passes removed every item.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' This range is the whole sheet grid, so the header row is cleared too
                        ' before the note is written.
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
                ' This inner Catch restores the progress bar and alerts but shows no message.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
