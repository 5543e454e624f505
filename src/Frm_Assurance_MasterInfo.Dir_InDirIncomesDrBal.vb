' Pulls ledgers from Tally over ODBC through late-bound ADODB objects, keeping only those whose
' primary group is Direct Incomes or Indirect Incomes and whose closing balance is below zero. The
' result is written to a new Excel worksheet. Control runs in a fixed order: choose the DSN for
' the process bitness, open the connection, open the recordset, add and name a sheet, and fill it
' through a QueryTable refresh. The connection is closed after the refresh, and the sheet is then
' reformatted, filtered and trimmed by the form's checkboxes. If the connection or query fails,
' the progress bar is ended, a message is shown, ScreenUpdating is restored and the method exits
' early.
Imports System.Math
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop.Excel
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Management
Imports System.Security.Cryptography
Imports Microsoft.Win32


Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works entirely on the active workbook and sheet, so Excel's selection and active sheet are
    ''' shared state between steps. Each step relies on the previous one having left the right sheet
    ''' or range active.
    ''' </summary>
    Private Sub Dir_InDirIncomesDrBal()
        Dim objTallyConn, cRst As Object
        Try
            Dim qt As Microsoft.Office.Interop.Excel.QueryTable
            Dim iRowCnt As Integer
            ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the ODBC data source
            ' must match the process bitness. A failed Open leaves Tally unreachable, so the
            ' method stops before any sheet is created.
            If IntPtr.Size = 4 Then
                Try
                    objTallyConn = CreateObject("ADODB.Connection")
                    objTallyConn.Open("DSN=TallyODBC_9000;")
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            ElseIf IntPtr.Size = 8 Then
                Try
                    objTallyConn = CreateObject("ADODB.Connection")
                    objTallyConn.Open("DSN=TallyODBC64_9000;")
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End Try
            End If
            Try
                ' Any exception from this helper is swallowed so it cannot abort the export; it is
                ' also called again after the query.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            iRowCnt = 1

            Try
                cRst = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient. The client-side cursor lets the recordset be handed to an
                ' Excel QueryTable after it opens. The Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                cRst.CursorLocation = 3
                ' The field aliases become the column captions. The WHERE clause keeps only
                ' negative closing balances in the two income groups.
                [cRst].Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers " & _
                        "Where ($_PrimaryGroup = 'Direct Incomes' Or  $_PrimaryGroup = 'Indirect Incomes') And $_ClosingBalance < 0", _
                        objTallyConn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' A failed query closes the already-open connection before reporting, so no ODBC
                ' session is left open on this path.
                objTallyConn.Close()
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference depends
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_DirIndirIncomeWithDrBal"

                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming fails when a sheet of that name already exists. The current millisecond
                ' is then appended, giving for example LL_DirIndirIncomeWithDrBal_347, and
                ' CurrentSheetName records whichever name was applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_DirIndirIncomeWithDrBal" & "_" & Now.Millisecond

                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try


            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try


            ' The recordset itself is the QueryTable's connection, with output anchored at A1 of
            ' the active sheet. Nothing is written until Refresh runs.
            Dim myListObject = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cRst, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            qt = myListObject
            GlobalVariable1.cDs = New DataSet
            ' Refresh copies the rows into the sheet. The connection is needed only until then, so
            ' it is closed right after.
            qt.Refresh()
            objTallyConn.Close()
            objTallyConn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Strips any "$" left in the header row, from A1 to the last contiguous filled
                ' column. The four captions are then written explicitly.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder _
                     :=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before FreezePanes freezes everything above it, so the header
                ' row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Dim iRow As Integer
                Try
                    ' Column D holds Closing Balance; Comma style and right alignment apply to the
                    ' whole column, header included.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                Catch ex As Exception
                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ex As Exception
                End Try

                Try
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception
                End Try



                ' The count includes the header row, so iRow = 2 means exactly one data row.
                iRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If iRow = 2 Then
                        ' With one data row, the balance is read as text. It is kept when the text
                        ' contains a minus sign; otherwise row 2 is deleted.
                        Dim F_Bal As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        If F_Bal.Contains("-") Then
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" + iRow.ToString).Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                        End If
                    Else
                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' The row offset is iRow - 2. For example, iRow = 5 gives
                            ' =IF(RC[-1]:R[3]C[-1]<0,TRUE,FALSE), which spans from the formula's
                            ' own row in column D down three rows.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & iRow - 2 & "]C[-1]<0,TRUE,FALSE)"

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & iRow))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & iRow).Select()
                            Globals.ThisAddIn.Application.Selection.Copy()

                            'Paste special options
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' Pasting values over the filled formulas leaves fixed TRUE/FALSE
                            ' results in column E, so they no longer recalculate.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, _
                                        Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Try

                                ' When no "False" is found, Find returns Nothing and .Select
                                ' throws. The catch then drops column E, so column E is removed on
                                ' every path through this block.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas _
                                    , LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:= _
                                    Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext _
                                    , MatchCase:=False, SearchFormat:=False).Select()
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                Exit Try
                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" + iRow.ToString).Select()
                        ' Filters column D to values above zero while rows 2 through iRow are
                        ' selected. Deleting the selection under an active filter removes only the
                        ' visible rows, leaving the negative balances.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & iRow).AutoFilter(Field:=4, Criteria1:=">0",
            Operator:=XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Clears the filter so the remaining rows show again. If no filter is active
                    ' this throws, and the empty catch absorbs it.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()


                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B because deleting B first would shift
                    ' Primary Group into B. C would then no longer be the intended column.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Try

                    ' Empty cells in A2 through E2 mean no ledger rows survived. The sheet is then
                    ' wiped and left with a single "No Records Found" message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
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
                ' Formatting errors end the progress bar and restore alerts without showing a
                ' message, leaving whatever partial sheet was built.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' The outer handler closes the connection through CloseAdoObject, because the failure
            ' may happen before the explicit Close ran. It then reports the exception text.
            CloseAdoObject(objTallyConn)
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
End Class
