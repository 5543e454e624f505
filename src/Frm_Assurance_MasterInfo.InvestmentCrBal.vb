' Builds an Excel worksheet of Tally ledgers whose primary group is Investments, read over ODBC,
' and trims it to the rows and columns the form asks for. InvestmentCrBal works in one pass: it
' opens the Tally connection, queries the ledgers into a recordset, adds a new sheet and loads the
' recordset into it through a QueryTable. It then closes both ADO objects before any formatting
' starts. Formatting, row removal and column removal all act on whatever sheet is active, so they
' rely on the new sheet staying active throughout. Most Excel steps sit in their own Try blocks
' with empty handlers, so a failing step is skipped and the rest still run. Failures while
' connecting or querying end the report with a prompt to open Tally, and other failures are shown
' as a general error message.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Imports System.Text.RegularExpressions

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form


#Region "Inventory Details"

#Region "Investments with Partially Cr.Balance"


    ''' <summary>
    ''' Reports Investments ledgers on a new sheet, then removes rows whose closing balance is below
    ''' zero and the Parent or Primary Group columns the user left unticked. The progress bar is
    ''' ended on each early exit and error path.
    ''' </summary>
    Private Sub InvestmentCrBal()
        Try
            Dim dbConnection As Object
            Dim recordset As Object
            Dim QryTbl As Excel.QueryTable
            Dim i As Integer
            dbConnection = Nothing
            recordset = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the bitness of the host process. Any other size leaves dbConnection as Nothing,
                ' and the query below then fails into its own handler.
                If IntPtr.Size = 4 Then
                    dbConnection = CreateObject("ADODB.Connection")
                    dbConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    dbConnection = CreateObject("ADODB.Connection")
                    dbConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch

            End Try

            i = 1
            Try
                recordset = CreateObject("ADODB.Recordset")
                recordset.CursorLocation = 3
                ' Only ledgers with primary group Investments and a closing balance above zero are
                ' requested. The aliases fix the column order Name, Parent, Primary Group, Closing
                ' Balance, which every later step assumes: D is the balance, and B and C are the
                ' optional columns.
                recordset.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Investments' And $_ClosingBalance > 0", dbConnection, 1, 3)
                Try
                    Call HttpReplace()
                Catch

                End Try
            Catch ex As Exception
                ' The connection may already be open here, so it is closed before the early exit.
                If dbConnection IsNot Nothing Then dbConnection.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch

            End Try

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Renaming throws when a sheet with that name already exists, and the fallback then
            ' appends the current millisecond, giving for example LL_InvestmentsWithCrBal_437.
            ' CurrentSheetName records whichever name was applied.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_InvestmentsWithCrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_InvestmentsWithCrBal" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Call Delimiters()
            Catch

            End Try

            Try
                ' The QueryTable takes the recordset as its source and writes from A1, with field
                ' names in row 1 and one ledger per row. Refresh is what copies the data, so it
                ' must run before the recordset is closed below.
                QryTbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                QryTbl.Refresh()
            Catch
                ' On a load failure both ADO objects are closed and the exception is rethrown to
                ' the outermost handler, which shows the error message.
                recordset.Close()
                dbConnection.Close()
                Throw
            End Try
            recordset.Close()
            recordset = Nothing
            dbConnection.Close()
            dbConnection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects from A1 to the last filled cell of row 1, so the "$" removal touches
                ' only header cells. A1 to D1 are then overwritten with fixed headers anyway.
                Dim rowMax As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                rowMax.Select()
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

                'Freezing The Panes Code

                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 was selected first, so freezing here keeps header row 1 in view while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' This row 1 alignment overrides the top/left alignment set on the used range
                ' above, so headers end up centred while data stays left-aligned.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Column D holds Closing Balance, so the Comma style and right alignment apply
                    ' only to the amounts.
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

                ' RowCount includes the header row, so a header plus five ledgers gives 6.
                Dim RowCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With a single ledger (RowCount 2), the balance text is checked directly for
                    ' a minus sign, and row 2 is deleted if one is found.
                    If RowCount = 2 Then
                        If CStr(Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value).Contains("-") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & RowCount).Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                        End If
                    Else
                        Try

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' For more rows, column E gets a TRUE/FALSE test on column D, filled
                            ' down to row RowCount and then frozen into values. With RowCount 6,
                            ' the formula in E2 covers D2:D6.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & RowCount - 2 & "]C[-1]>0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()

                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & RowCount & ""))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & RowCount & "").Select()

                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Try
                                ' Find is only a probe. If no cell says False, Find returns
                                ' Nothing and Select throws, so the handler drops the helper
                                ' column and jumps past the deletion.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo SkipNegativeRows
                            End Try

                            ' The helper column is removed on every route before filtering, so it
                            ' never remains in the report.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try

                        ' Rows 2 to RowCount are selected, and the filter then hides each row
                        ' whose balance is not below zero. Deleting the selection removes the rows
                        ' left visible, which are the negative balances.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & RowCount & "").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & RowCount & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    End If
' Both routes meet here, and ShowAllData clears the filter so the remaining rows are visible
' again.
SkipNegativeRows:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' C is deleted before B on purpose. Deleting B first would shift Primary Group
                    ' into B, and the second delete would then remove Name's neighbour instead.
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
                    ' If row 2 is empty in A to E, no ledger survived. The whole sheet is cleared
                    ' and a single message is left in A1. Checking through E covers every layout,
                    ' whether or not columns were removed above.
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
                ' The error path turns alerts back on before showing the message.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("The report could not be completed. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Catch ex As Exception
            EndProgressBar()
            MessageBox.Show("The report could not be completed. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#End Region


End Class
