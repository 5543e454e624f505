' Reads every ledger whose primary group is Fixed Assets and whose closing balance is non-zero
' from Tally over an ODBC DSN, using late-bound ADO, and lays the rows onto a new Excel worksheet
' through a QueryTable. It then fixes and formats the header row and deletes rows whose Closing
' Balance is above zero. If nothing is left, the sheet is replaced with a "No Records Found" note.
' A failed connection or query ends the progress bar, shows a message, restores screen updating
' and exits early. The Finally block closes the connection only if it was not already closed and
' released.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json.Linq
Imports System.Object
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Partial Public Class Frm_Assurance_VerifyTrans
    Inherits System.Windows.Forms.Form

#Region "FIXED ASSETS"
    Private Sub FixedAssetsDrBal()
        Dim obj As Object = Nothing
        Try

            Dim objCmd As Object = Nothing

            Try
                ' The DSN is picked by process bitness: a 4-byte pointer means a 32-bit process
                ' and the 32-bit driver name, and 8 bytes means the 64-bit one. A failed Open
                ' lands in the Catch below, which treats it as Tally not running.
                If IntPtr.Size = 4 Then
                    obj = CreateObject("ADODB.Connection")
                    obj.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    obj = CreateObject("ADODB.Connection")
                    obj.Open("DSN=TallyODBC64_9000;")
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

            Dim iCnt As Integer = 1
            Try
                objCmd = CreateObject("ADODB.Recordset")
                ' This is ADO's client-side cursor (adUseClient). The Open arguments 1 and 3
                ' request a keyset cursor with optimistic locking. The column aliases become the
                ' QueryTable's header row.
                objCmd.CursorLocation = 3
                objCmd.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Fixed Assets' And $_ClosingBalance <> 0", obj, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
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



            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference in this
            ' method depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "FixedAssetsDrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming throws when a sheet with this name already exists, so the current
                ' millisecond (0–999) is appended, giving for example FixedAssetsDrBal_437.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "FixedAssetsDrBal" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The open recordset is the QueryTable's source, and Refresh writes the header plus
            ' data rows starting at A1. The connection has to stay open until this refresh
            ' completes.
            With CType(Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objCmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1")), Excel.QueryTable)
                cDs = New DataSet
                .Refresh()
            End With

            ' Setting obj to Nothing after closing keeps the Finally block from closing it a
            ' second time.
            obj.Close()
            obj = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).Select()

                ' The row 1 cells from A1 to the last contiguous header cell have "$" stripped.
                ' The four header names are then written explicitly anyway.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes only the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1)
                    .Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    With .EntireRow
                        .HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        .font.bold = True
                    End With
                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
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

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' rCount is the used row count including the header. With 10 used rows, rows
                    ' 2:10 are selected and the filter covers A1:D10.
                    Dim rCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                    Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & rCount & "").Select()
                    ' With the filter on field 4 applied, deleting the selected rows removes only
                    ' the visible ones, which are those with Closing Balance greater than 0.
                    ' ShowAllData then unhides the remaining rows, which are shifted up.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & rCount & "").AutoFilter(Field:=4, Criteria1:=">0", Operator:=Excel.XlAutoFilterOperator.xlAnd)

                    Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Catch ex As Exception

                End Try

                Try
                    ' An empty row 2 in columns A through E means every row was filtered out or
                    ' the query returned nothing. In that case the whole sheet is cleared, leaving
                    ' only the message in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                ' On success alerts remain suppressed when the method returns, while the error
                ' path below switches them back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            EndProgressBar()
        Finally
            ' The connection reaches this point still open only when an exception was raised after
            ' Open succeeded but before the explicit Close. Errors while closing it are ignored.
            If obj IsNot Nothing Then
                Try
                    obj.Close()
                Catch
                End Try
            End If
        End Try
    End Sub

#End Region

End Class
