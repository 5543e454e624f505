' Builds a new Excel worksheet listing ledgers from the running Tally company whose primary group
' is Loans (Liability) and whose closing balance is below zero. It opens an ODBC connection
' through ADO and runs the ledger query. An Excel QueryTable copies the recordset onto the sheet,
' and the connection is closed once the data is on the sheet. The sheet is then relabelled,
' formatted and pruned with Excel filter and delete operations, and columns are dropped according
' to the form's Parent and Primary Group check boxes. Every step works on the active sheet and the
' current selection, so the order of the Select calls matters. Failures in optional steps are
' swallowed, while failures to connect or query end the progress bar and stop with a message.
Imports System.Data.SqlClient
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Web.UI.WebControls
Imports System.Windows.Documents
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports ADODB
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Newtonsoft.Json
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no input and returns nothing; its output is the new sheet, left as the active sheet
    ''' with A1 selected.
    ''' </summary>
    Private Sub LoadLiabtDrBal()
        Dim CnTallyError, cn, WaitFor1 As Object
        Dim rs As Object

        Try
            Dim qt As QueryTable
            Dim g As Integer

            Try
                ' The DSN is chosen by process bitness: a pointer size of 4 means a 32-bit process
                ' and uses the 32-bit Tally DSN, and a size of 8 uses the 64-bit DSN.
                If (IntPtr.Size = 4) Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' An open failure is reported as Tally not running; ScreenUpdating is turned back
                ' on before leaving so Excel is not left frozen.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Any failure in this shared helper is ignored so that it never stops the export.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            Dim g1 As Integer
            g = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' A CursorLocation of 3 is a client-side cursor, and the arguments 1 and 3 open it
                ' keyset with optimistic locking. The query keeps only ledgers whose closing
                ' balance is below zero.
                rs.CursorLocation = 3
                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Loans (Liability)' And $_ClosingBalance < 0", cn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                ' If the query fails, the already opened connection is closed before the method
                ' exits.
                If cn IsNot Nothing Then cn.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_LoanLiabilityWithDrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Excel rejects a duplicate sheet name, so a second run adds the current
                ' millisecond as a suffix. CurrentSheetName records whichever name was actually
                ' applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_LoanLiabilityWithDrBal" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable binds the open recordset to A1 of the active sheet. Refresh copies
            ' the rows in, which is why the connection can be closed straight afterwards.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New DataSet
            qt.Refresh()
            cn.Close()
            cn = Nothing

            Dim dtype As Integer
            Dim rangeInString As String


            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                ' Strips any leftover "$" from the header row. The headers are then overwritten
                ' with fixed labels, so later steps can rely on column D holding the balance.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)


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
                ' Selecting row 2 before freezing keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()


                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.VerticalAlignment = XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    ' Column D gets the Comma style and right alignment because it holds the
                    ' numeric balances.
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
                    GlobalVariable1.HormoniseColName()
                    GlobalVariable1.HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' The data starts at A1, so the used row count equals the last row including the
                ' header. A value of 2 means exactly one data row.
                Dim lastrow2 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If lastrow2 = 2 Then
                        Dim iv As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        ' With a single row, its balance is checked as text: D2 of "-5000" keeps
                        ' the row, while "5000" has no minus sign and the row is deleted.
                        If iv.Contains("-") Then
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastrow2 & "").Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        End If

                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' Column E is a temporary helper that tests the balance in column D
                            ' for being below zero. For lastrow2 = 5 the formula in E2 refers to
                            ' rows 2 to 5 of column D, and AutoFill extends it down to E5.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & lastrow2 - 2 & "]C[-1]<0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrow2 & ""))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastrow2 & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' The formulas are replaced by their TRUE/FALSE values so that Find
                            ' below searches fixed text.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = 0
                            Try
                                ' Find returns Nothing when no cell is FALSE, and the Select call
                                ' then raises. In that case every balance is negative, so the
                                ' helper column is removed and the row deletion is skipped.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas, LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo SkipDelete
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastrow2 & "").Select()
                        ' Filters column D to positive values so the deletion of the selected data
                        ' rows acts on the rows that passed the filter.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & lastrow2 & "").AutoFilter(Field:=4, Criteria1:=">0", Operator:=XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                    End If

SkipDelete:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' ShowAllData clears the filter again so the remaining rows are visible.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If Chk_PrimaryGroup.Checked = False Then
                        ' Column C is deleted before column B so that "C" still means Primary
                        ' Group when it is removed. Deleting B first would shift Primary Group
                        ' into B and remove the wrong column.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try


                Try
                    ' If the first data row is empty in columns A to E, no ledger survived the
                    ' query and the pruning. The whole sheet is then cleared and replaced by a
                    ' single bold "No Records Found" message.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                        Globals.ThisAddIn.Application.Selection.Font.Bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                ' Failures during formatting or pruning end the progress bar, turn alerts back on
                ' and show the exception text.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch ex As Exception
            ' Any other failure ends the progress bar, releases the Tally connection and shows
            ' the error.
            GlobalVariable1.EndProgressBar()
            ' The recordset and the connection are both released here because the failure may have
            ' happened before the connection was closed above.
            CloseAdoObject(rs)
            CloseAdoObject(cn)
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
End Class
