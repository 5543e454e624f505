' Builds an Excel worksheet that lists Tally ledgers whose primary group is Direct Expenses or
' Indirect Expenses and whose closing balance is above zero in the ODBC query. The routine opens
' an ADODB connection through an ODBC DSN and runs the query into a recordset. It hands that
' recordset to an Excel QueryTable on a new sheet, then closes both ADO objects. Next it formats
' the sheet, removes rows with negative balances, drops optional columns according to two form
' checkboxes, and replaces an empty result with a message. A failure while connecting or querying
' ends the progress bar, restores screen updating and stops the routine, while most formatting
' steps swallow their own errors so that later steps still run.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms

Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Data.SqlClient
Imports WINCER_GRD
Imports WINCER_Tab.CustomTabControl

Imports System.Management
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills a new worksheet from Tally and then reshapes it in place, acting on whatever sheet is
    ''' active after the Sheets.Add call, so the steps below must keep that sheet active.
    ''' </summary>
    Private Sub Dir_InDirExpensesCrBal()
        ' The connection and recordset are declared outside the outer Try so that its final Catch
        ' can close them through CloseAdoObject.
        Dim objconnection As Object = Nothing
        Dim objrs As Object = Nothing
        Try
            Dim objcmd As Object
            Dim Qt As Excel.QueryTable
            objconnection = Nothing
            objcmd = Nothing
            Try
                ' IntPtr.Size gives the process bitness (4 bytes for 32-bit, 8 for 64-bit), and a
                ' process can only use an ODBC DSN of its own bitness, so each case opens a
                ' matching DSN name.
                If (IntPtr.Size = 4) Then
                    objconnection = CreateObject("ADODB.Connection")
                    objconnection.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    objconnection = CreateObject("ADODB.Connection")
                    objconnection.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' Any failure to open the DSN is reported as Tally not being open, and the routine
                ' stops before a sheet is added.
                Call EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim cnt As Integer = 1
            objrs = Nothing
            Try
                objrs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic. The query uses Tally's $-prefixed field names and keeps only
                ' expense ledgers with a positive closing balance.
                objrs.CursorLocation = 3
                objrs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or  $_PrimaryGroup = 'Indirect Expenses') And $_ClosingBalance > 0", objconnection, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

            Catch ex As Exception
                ' The close is wrapped on its own so that a failing close cannot skip the message
                ' and the early exit below.
                Try
                    objconnection.Close()
                Catch
                End Try
                Call EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try


            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Excel rejects a duplicate sheet name, so a second run falls back to a name with
                ' the current millisecond (0 to 999) appended. If that name also clashes, the
                ' error reaches the outer Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_DirIndirExpenseWithCrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_DirIndirExpenseWithCrBal" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The recordset itself is the QueryTable source, with its output anchored at A1 of the
            ' sheet just added.
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objrs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh copies the rows into the sheet, so it must run before the recordset and
            ' connection are closed just below.
            Qt.Refresh()
            Call objrs.Close()
            Call objconnection.Close()

            objconnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range((Globals.ThisAddIn.Application.Selection), Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips any "$" left from the Tally field syntax in the header row, from A1 to
                ' the last filled cell on its right; the four headers are then written explicitly
                ' anyway.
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
                ' With row 2 selected, FreezePanes keeps header row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Column D holds the closing balance, so it gets the Comma style and right
                    ' alignment.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' dt1 counts the header row too: one header and nine ledgers give 10, and a single
                ' ledger gives 2.
                Dim dt1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Select Case dt1
                        Case 2
                            Dim data As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                            ' With a single data row, the balance's text is checked for a minus
                            ' sign, and that row is deleted if it is negative. An empty D2 makes
                            ' data Nothing, so Contains throws and the outer handler skips
                            ' ShowAllData.
                            If data.Contains("-") Then
                                Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & dt1 & "").Select
                                Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                            End If
                        Case Else

                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                                ' Helper column E tests the balances in column D. For dt1 = 10 the
                                ' relative reference R[8] spans D2:D10, and AutoFill then copies
                                ' the formula down to E10.
                                Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & CStr(dt1 - 2) & "]C[-1]>0,TRUE,FALSE)"
                                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                                Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & dt1 & ""))
                                Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & dt1 & "").Select
                                Globals.ThisAddIn.Application.Selection.Copy
                                Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                                ' Pasting values turns the helper formulas into plain TRUE or
                                ' FALSE so that Find can look for the text False.
                                Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                                Globals.ThisAddIn.Application.CutCopyMode = False
                                Try
                                    ' Find returns Nothing when no cell reads False, so the
                                    ' chained Select throws. The Catch then removes the helper
                                    ' column and leaves the Select Case, which skips the
                                    ' negative-row deletion.
                                    Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select
                                Catch ex As Exception
                                    Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                                    Exit Select
                                End Try

                                ' The helper column is removed whether or not a False was found,
                                ' so that only columns A to D remain.
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                            End Try

                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & dt1 & "").Select
                            ' The AutoFilter on field 4 (column D) shows only balances below zero,
                            ' and the following Delete acts on the selected rows 2 to dt1 while
                            ' that filter is in force.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & dt1 & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)


                    End Select
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' ShowAllData clears the filter criteria so that every remaining row is shown
                    ' again.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B because deleting B first would shift
                    ' Primary Group from C into B.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception

                End Try
                Try
                    ' After filtering and column removal, a blank second row (columns A to E)
                    ' means no ledger survived, so the sheet is cleared and a message is written
                    ' in its place.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 is the full grid of a modern Excel sheet, so every cell's
                        ' contents are cleared while formats stay.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Errors from the formatting block end the progress bar and turn alerts back on
                ' before leaving.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

        Catch ex As Exception
            ' Errors that escape every inner handler close any open ADO objects, end the progress
            ' bar, show the exception text and restore screen updating.
            CloseAdoObject(objrs)
            CloseAdoObject(objconnection)
            Call EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub

End Class
