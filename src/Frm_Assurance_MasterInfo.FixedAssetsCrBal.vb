' Builds a worksheet that lists ledgers from an ODBC data source whose primary group is 'Fixed
' Assets' and whose closing balance the query reports as above zero. FixedAssetsCrBal opens an ADO
' connection, runs the query into a client-side recordset, and loads that recordset onto a newly
' added sheet through an Excel QueryTable. It then renames the headers, formats the sheet, and
' removes rows with a negative Closing Balance. It drops the Parent and Primary Group columns when
' their check boxes are cleared, and writes "No Records Found" when no data row is left. On a
' failed connection or query it ends the progress bar, shows a message and exits before any sheet
' is added.
Imports System.Text.RegularExpressions
Imports WINCER_GRD
Imports WINCER_PF
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Tools.Excel
Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    Private Sub FixedAssetsCrBal()

        Try

            Dim xcon As Object
            Dim cmd As Object
            Dim qy As Microsoft.Office.Interop.Excel.QueryTable
            Dim rCount As Integer
            xcon = Nothing
            cmd = Nothing

            Try
                ' The pointer size picks the data source name that matches the process bitness: 4
                ' bytes uses the 32-bit DSN and 8 bytes uses the 64-bit DSN.
                If IntPtr.Size = 4 Then
                    xcon = CreateObject("ADODB.Connection")
                    xcon.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    xcon = CreateObject("ADODB.Connection")
                    xcon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' The progress bar is ended and screen updating restored before the early exit, so
                ' Excel is not left frozen when the source cannot be reached.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            rCount = 1
            Try
                cmd = CreateObject("ADODB.Recordset")
                ' The value 3 is adUseClient, a client-side cursor, and the Open arguments 1 and 3
                ' are a keyset cursor with optimistic locking.
                cmd.CursorLocation = 3
                cmd.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Fixed Assets' And $_ClosingBalance > 0", xcon, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' The connection is closed here because the query failed after the connection had
                ' already opened.
                If xcon IsNot Nothing Then xcon.Close()
                xcon = Nothing
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet active, and every later ActiveSheet call depends on
            ' that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_FixedAssetsWithCrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' If the fixed name is already in use the rename throws, so the current
                ' millisecond (0–999) is appended as a suffix, for example
                ' "LL_FixedAssetsWithCrBal_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_FixedAssetsWithCrBal_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable takes the open recordset as its connection and writes the header row
            ' plus one row per ledger, starting at A1.
            qy = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            Try
                qy.Refresh()
            Finally
                ' Finally closes the connection even if Refresh throws; any such exception still
                ' reaches the outer handler.
                xcon.Close()
                xcon = Nothing
            End Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select
                ' The imported header cells carry the query's "$" field prefixes. This replace
                ' strips them from row 1, and the next lines then set the final header text.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes keeps the header row fixed while the
                ' sheet scrolls.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                ' The row count includes the header. A value of 2 therefore means exactly one data
                ' row, and a value of 5 means data in rows 2 to 5.
                Dim lRow As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With a single data row no filter is used: the row is deleted when the text
                    ' of its balance in D2 contains a minus sign.
                    If lRow = 2 Then
                        Dim sVal As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        If sVal.Contains("-") Then
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lRow & "").Select
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)
                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            ' A helper formula in E2 compares the whole balance range against
                            ' zero. For lRow = 5 it reads RC[-1]:R[3]C[-1], which is D2:D5.
                            ' AutoFill copies it to E5, and the results are then pasted back as
                            ' values.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & (lRow - 2) & "]C[-1]>0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lRow & ""))
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & lRow & "").Select
                            Globals.ThisAddIn.Application.Selection.Copy
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Microsoft.Office.Interop.Excel.XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)

                            Globals.ThisAddIn.Application.CutCopyMode = False

                            Try
                                ' Find returns Nothing when no cell reads "False", so calling
                                ' Select on it throws. The handler then deletes the helper column
                                ' and skips the negative-row filtering.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Microsoft.Office.Interop.Excel.XlFindLookIn.xlFormulas, LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, SearchDirection:=Microsoft.Office.Interop.Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()

                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete

                                GoTo SelectFirstCell
                            End Try

                            ' When a "False" is found, the helper column is removed before the
                            ' filter, so the filter range A:D stays the same width as the data.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete

                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete

                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & lRow & "").Select
                        ' The data rows stay selected while the filter on Closing Balance "<0" is
                        ' applied. The next line then deletes that selection.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & lRow & "").AutoFilter(Field:=4, Criteria1:="<0", Operator:=Microsoft.Office.Interop.Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlUp)

                    End If

SelectFirstCell:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    ' ShowAllData clears the filter so that any remaining rows are visible again.
                    ' It throws when no filter is in effect, and the empty Catch absorbs that.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    If Chk_PrimaryGroup.Checked = False Then
                        ' Primary Group in C is deleted before Parent in B. If B were removed
                        ' first, Primary Group would shift into B, and deleting C would hit
                        ' Closing Balance.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                Catch ex As Exception

                End Try
                Try
                    ' Empty cells in A2 through E2 mean that no data row survived the query, the
                    ' negative-balance deletion, or the column removal.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                       Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                       Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' The full grid range XFD1048576 clears every cell, so only the "No
                        ' Records Found" message remains on the sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure ends the progress bar and restores alerts without any
                ' message. The imported data stays on the sheet.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try
        Catch ex As Exception
            ' The outer handler catches errors thrown outside the inner blocks, such as a failed
            ' QueryTable Refresh, and shows the exception text.
            GlobalVariable1.EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

End Class
