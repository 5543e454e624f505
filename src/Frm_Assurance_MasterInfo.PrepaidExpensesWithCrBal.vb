' Builds a worksheet of ledgers in the prepaid expenses group by querying an ODBC data source
' through late-bound ADO objects and loading the recordset into an Excel QueryTable on a new
' sheet. The single method opens the connection, runs the query, loads the rows and then reformats
' the sheet in place through the active Excel selection. Because most formatting steps act on
' whatever is selected or active, their order matters. Rows with negative closing balances are
' removed, and the Parent and Primary Group columns are kept only when their checkboxes are
' ticked. An empty result is replaced with a "No Records Found" message.
Imports System.Data
Imports System.Data.DataTableExtensions
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Drawing
Imports Microsoft.Office.Tools.Ribbon
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class Frm_Assurance_MasterInfo

    ''' <summary>
    ''' Reads the form's checkboxes and writes the shared CurrentSheetName and cDs fields. Every
    ''' failure ends the progress bar. A connection or query failure also shows a message and exits
    ''' before any sheet is added.
    ''' </summary>
    Private Sub PrepaidExpensesWithCrBal()
        Dim ODBCCon As Object = Nothing
        Try
            Dim QT As Excel.QueryTable
            Dim rsODBC As Object = Nothing
            Try
                ' The DSN is chosen by process bitness: a pointer size of 4 means a 32-bit Office
                ' process, and 8 means a 64-bit one.
                If IntPtr.Size = 4 Then
                    ODBCCon = CreateObject("ADODB.Connection")
                    ODBCCon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ODBCCon = CreateObject("ADODB.Connection")
                    ODBCCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                Call EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            Dim v As Integer = 1
            With rsODBC
                Try
                    rsODBC = CreateObject("ADODB.Recordset")
                    ' In ADO, a CursorLocation of 3 is a client-side cursor, and the arguments 1,
                    ' 3 to Open are a keyset cursor with optimistic locking. This gives the
                    ' QueryTable a fully fetched recordset to read.
                    rsODBC.CursorLocation = 3
                    ' Only ledgers whose primary group or direct parent is 'Prepaid Expenses' and
                    ' whose closing balance is above zero are returned.
                    rsODBC.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] " _
                             & "From ListofAllLedgers " _
                             & "Where ($_PrimaryGroup = 'Prepaid Expenses' Or $Parent = 'Prepaid Expenses') " _
                             & "And $_ClosingBalance > 0", ODBCCon, 1, 3)
                    Try
                        Call HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    Call EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    ' The connection is already open when the query fails, so it is closed here
                    ' before exiting.
                    ODBCCon.Close()
                    Exit Sub
                End Try
            End With
            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference relies
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_PrepaidExpWithCrBal"

                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            Catch ex As Exception
                ' A sheet with this name already exists in the workbook, so the current
                ' millisecond is appended to give a name such as LL_PrepaidExpWithCrBal_417.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_PrepaidExpWithCrBal" & "_" & Now.Millisecond

                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name

            End Try
            Try
                Call GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable is bound to the open recordset and writes it from A1 with a header
            ' row. The connection can only be closed after Refresh has copied the data.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsODBC, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            QT.Refresh()
            ODBCCon.Close()
            ODBCCon = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selects the header row from A1 across to the last filled column, so the "$"
                ' removal below touches only the headers.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


                ' The headers are then overwritten with fixed names, so later steps can rely on
                ' column D being Closing Balance.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes keeps row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True


                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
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
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' irow counts the header plus the data rows. For example, 9 ledgers give irow =
                ' 10.
                Dim irow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With a single data row, the formula pass below is skipped. Row 2 is removed
                    ' when the text of its balance contains a minus sign.
                    If irow = 2 Then
                        If CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value).Contains("-") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & irow & "").Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                        End If
                    Else

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()


                            ' Puts a helper TRUE/FALSE test on the column D balance in column E.
                            ' With irow = 10, E2 refers to D2 through D10, and the fill then
                            ' covers E2:E10.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & irow - 2 & "]C[-1]>0,TRUE,FALSE)"

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()


                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & irow & ""))

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & irow & "").Select()

                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()

                            ' Pasting as values turns the formulas into plain TRUE/FALSE text that
                            ' Find can search.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False _
            , Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Try
                                ' When no FALSE exists, Find returns Nothing and Select throws.
                                ' The handler then drops the helper column and jumps past the row
                                ' deletion, because no row has a non-positive balance.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt _
                                :=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:= _
                                False, SearchFormat:=False).Select()
                            Catch ex As Exception

                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo SkipNegativeRows
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()

                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()

                        End Try

                        ' Rows 2 through irow are selected before the filter is applied. After
                        ' filtering to balances below zero, deleting the selection removes the
                        ' matching visible rows.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & irow & "").Select()

                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & irow & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=Excel.XlAutoFilterOperator.xlAnd)

                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)


                    End If
SkipNegativeRows:

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' ShowAllData clears the filter so the remaining rows show. It throws when no
                    ' filter is active, and the surrounding Catch absorbs that.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B. Deleting B first would shift Primary
                    ' Group into B, and the wrong column would then be removed.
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
                    ' When the data row holds nothing in columns A through E, the whole sheet is
                    ' cleared and only a message is left in A1.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And
                               (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then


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
                Call EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
        Catch ex As Exception
            Call EndProgressBar()
            ' Releases the connection when an error escapes the inner handlers. On the normal path
            ' it was already closed and set to Nothing after the refresh.
            CloseAdoObject(ODBCCon)

        End Try
    End Sub

End Class
