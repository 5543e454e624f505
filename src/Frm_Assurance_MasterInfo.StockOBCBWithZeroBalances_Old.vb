' Builds an Excel worksheet of Tally ledgers whose name contains "Stock" and whose closing balance
' the query reports above zero, read through an ADODB connection to a Tally ODBC data source. The
' recordset is handed to an Excel QueryTable, which writes it into a newly added active sheet. The
' sheet is then tidied: headers are rewritten, columns are formatted, and rows are pruned by the
' sign of column D. Optional columns are dropped according to the form's checkboxes. Every Excel
' step works on the active sheet and the current selection, so the order of the select-then-act
' calls matters.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports System.Math
Imports System.Threading
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports Timer = System.Timers.Timer
Imports Microsoft.Win32.TaskScheduler
Imports Mixpanel
Imports System.Text.Encoding
Imports System.Management
Imports System.Data.SqlClient
Imports System.Threading.Thread
Imports WINCER_PF.Winforms.Ribbon
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Failures from the helper calls are swallowed. Connection and query failures end the progress
    ''' bar, show a message and exit. Any other error falls through to the outer handler, which
    ''' closes whatever ADO objects are open.
    ''' </summary>
    Private Sub StockOBCBWithZeroBalances_Old()
        Dim Conn, rs As Object
        Try
            Dim i, r As Integer
            Dim Queries As Excel.QueryTable

            Conn = Nothing : rs = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the process bitness. Opening fails when the data source does not answer, which
                ' the catch reports as Tally not being open.
                If IntPtr.Size = 4 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    Conn = CreateObject("ADODB.Connection")
                    Conn.Open("DSN=TallyODBC64_9000;")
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

            r = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' The value 3 is adUseClient, and in the Open call 1 is adOpenKeyset and 3 is
                ' adLockOptimistic. A client-side cursor lets the QueryTable read the whole result
                ' after the open returns.
                rs.CursorLocation = 3

                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($Name Contains 'Stock') And $_ClosingBalance > 0", Conn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                If Conn IsNot Nothing Then Conn.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference depends
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StockOBCBCrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming throws when a sheet with that name already exists. Appending the
                ' current millisecond (0–999) usually gives a free name, and CurrentSheetName
                ' records whichever name was applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "StockOBCBCrBal_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            Dim Qt As Excel.QueryTable
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            Queries = Qt

            cDs = New DataSet()

            ' Refresh copies the recordset into the sheet starting at A1. Only after that is the
            ' connection closed.
            Queries.Refresh()
            Conn.Close()
            Conn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Selecting row 2 before setting FreezePanes keeps row 1 fixed as the header while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim rCount As Integer

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch Ex As Exception

                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ip As Exception
                End Try

                ' rCount counts used rows including the header. For example, a header plus four
                ' ledgers gives 5.
                rCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' With exactly one data row, D2 is checked as text and the row is deleted if
                    ' it contains a minus sign. This avoids the fill and filter path below, which
                    ' assumes several rows.
                    If rCount = 2 Then

                        Dim TestString As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value

                        If TestString.Contains("-") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & CInt(rCount) & "").Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        End If

                    Else

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' For rCount = 5 the formula in E2 compares RC[-1]:R[3]C[-1], that is
                            ' D2:D5 relative to the cell. AutoFill then shifts it down to E5, and
                            ' pasting values replaces the formulas with the TRUE/FALSE results.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & CInt(rCount - 2) & "]C[-1]>0,TRUE,FALSE)"

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & CInt(rCount)))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & CInt(rCount) & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()

                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Try
                                ' When no cell holds False, Find returns Nothing and calling
                                ' Select on it throws. The catch then removes the helper column
                                ' and jumps past the filter-and-delete step, so no rows are
                                ' removed.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell,
                                LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Catch
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo Jump
                            End Try

                            ' The helper column E is always discarded. It is only used to decide
                            ' whether the deletion below runs.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        Catch ip As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & CInt(rCount) & "").Select()
                        ' Rows 2 to rCount stay selected while the filter on column D keeps only
                        ' values below zero. Deleting the selection with the filter active removes
                        ' the visible negative-balance rows. ShowAllData afterwards clears the
                        ' filter again.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & CInt(rCount) & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
Jump:
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ip As Exception
                End Try

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' Column C is deleted before column B. If B went first, Primary Group would
                    ' shift into C and the second delete would remove Closing Balance instead.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If

                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                Catch ip As Exception
                End Try

                Try
                    ' An entirely empty row 2 across A–E means no data survived the pruning. The
                    ' whole sheet is then cleared and replaced by a single "No Records Found"
                    ' cell.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                                Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                                    Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                    End If
                Catch ip As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ip As Exception
                ' Errors from the formatting block end the progress bar and turn Excel alerts back
                ' on, which were switched off for the deletions.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

        Catch ip As Exception
            Try
                ' Each close is guarded for Nothing and wrapped in its own Try, so a failed close
                ' does not stop the progress bar from being ended.
                If rs IsNot Nothing Then rs.Close()
                If Conn IsNot Nothing Then Conn.Close()
            Catch
            End Try
            EndProgressBar()
        End Try
    End Sub

End Class
