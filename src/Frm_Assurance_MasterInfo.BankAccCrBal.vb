' Pulls bank-account ledgers with a closing balance above zero from Tally through an ODBC data
' source into a new sheet of the active Excel workbook, then shapes that sheet into a formatted,
' filtered report. BankAccCrBal opens an ADO connection, runs the query into a recordset, gives
' that recordset to an Excel QueryTable, and closes the connection after the refresh. Every later
' step works through ActiveSheet and Selection, so the new sheet must stay active throughout. It
' records the sheet name in CurrentSheetName, resets cDs, and reads Chk_PrimaryGroup and
' Chk_Parent to decide which columns stay.
Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports Newtonsoft.Json.Linq
Imports System.Math

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the LL_BankAccountWithCrBal sheet from Tally ledgers over ODBC. Any unexpected error
    ''' ends the progress bar and shows the error.
    ''' </summary>
    Private Sub BankAccCrBal()

        ' Declared outside the outer Try so the final Catch can pass it to CloseAdoObject; it
        ' stays Nothing if opening fails.
        Dim cn As Object = Nothing
        Try
            Dim QT As Excel.QueryTable
            'recordset code
            Dim rs As Object = Nothing
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen is
                ' the one registered for the bitness of the running Excel process.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed open ends the method here: the progress bar stops, the user is told to
                ' open Tally, and ScreenUpdating is restored before leaving.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            '-----------------------------------
            'TO CHECK INTERNET CONNECTION
            Try
                ' Any failure of HttpReplace is swallowed so it never stops the export.
                HttpReplace()
            Catch ex As Exception
            End Try
            '-------------------------------

            Dim count1 As Integer = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic, so the full result set is held on the client once opened.
                rs.CursorLocation = 3
                ' Only ledgers whose primary group is 'Bank Accounts' and whose closing balance is
                ' above zero are returned, as four aliased columns.
                rs.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Bank Accounts' And $_ClosingBalance > 0", cn, 1, 3)

                ''-----------------------------------
                ''TO CHECK INTERNET CONNECTION
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                '-------------------------------

            Catch ex As Exception
                ' When the query fails, the connection already opened is released before the same
                ' Tally message is shown.
                CloseAdoObject(cn)
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            '-----------------------------------
            'TO CHECK INTERNET CONNECTION
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            '-------------------------------

            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                ' Renaming throws when a sheet with this name already exists, so the fallback
                ' appends the current millisecond, e.g. LL_BankAccountWithCrBal_437;
                ' CurrentSheetName keeps whichever name was applied.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_BankAccountWithCrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_BankAccountWithCrBal" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The recordset itself is the QueryTable's connection, so its rows, headers first,
            ' land on the new sheet starting at A1.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            ' cDs is replaced with an empty DataSet; nothing else in this method reads it.
            cDs = New DataSet

            ' Refresh must run before the connection is closed just below, because it reads the
            ' recordset opened on that connection.
            QT.Refresh()
            'recordset close
            cn.Close()
            cn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Strips any '$' from the header cells, from A1 to the last filled cell on its
                ' right; the four headers are then overwritten with fixed names anyway.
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
                ' Selecting row 2 before FreezePanes freezes everything above it, so the header
                ' row stays in view while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Row 1 is centred and bold after the sheet-wide left alignment above, overriding
                ' it for the headers only.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    ' Column D holds the closing balance; a failure while styling it is ignored.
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
                'Formulla Converter to Value Code
                Dim lastRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                ' lastRow counts rows of the used range, which starts at row 1 here, so it is the
                ' last filled row including the header; 2 means a single ledger row.
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = 0
                    ' With one data row, that row is deleted when the balance text in D2 contains
                    ' a minus sign.
                    If lastRow = 2 Then
                        Dim myRR As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        If myRR.Contains("-") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastRow & "").Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' The relative range starts at the row's own D cell and reaches down
                            ' lastRow − 2 rows: with lastRow = 10, E2 gets
                            ' =IF(D2:D10>0,TRUE,FALSE). It is filled to the last row and pasted
                            ' back as values so column E holds fixed TRUE/FALSE results.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & lastRow - 2 & "]C[-1]>0,TRUE,FALSE)"

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastRow & ""))

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lastRow & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Try
                                ' Find returns Nothing when no FALSE is present, and Select on
                                ' Nothing throws, so the Catch removes the helper column and jumps
                                ' past the row deletion; getting past this line means a FALSE was
                                ' found.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:=Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                                GoTo extends
                            End Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        Catch ex2 As Exception
                            ' On any other error in the flagging step the helper column is still
                            ' removed and the deletion below still runs.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete()
                        End Try
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lastRow & "").Select()
                        ' Filtering column D to values below zero before deleting rows 2 to
                        ' lastRow makes the deletion act on the rows the filter leaves visible,
                        ' removing ledgers with a negative balance.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & lastRow & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    End If
extends:

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' ShowAllData clears the filter criteria so the remaining rows are visible
                    ' again; if it throws, the empty Catch skips it.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()


                Catch ex As Exception
                End Try

                'For Primary Group  
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is removed before column B, because deleting B first would shift
                    ' Primary Group into C's place and the wrong column would go.
                    If Not Chk_PrimaryGroup.Checked = True Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                    End If
                    If Not Chk_Parent.Checked = True Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Try
                    ' An empty row 2 across columns A to E means no ledger survived the query and
                    ' filtering, so the whole sheet is cleared and a single message is left in A1.
                    If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                '--------------------------------------------------------------------
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Alerts stay off when the method finishes normally; only the Catch below turns
                ' them back on.
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A failure during formatting stops the progress bar and re-enables alerts,
                ' leaving the sheet as it stands.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


        Catch ex As Exception
            ' Any other error closes the connection if one was opened, stops the progress bar and
            ' shows the exception text.
            CloseAdoObject(cn)
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
