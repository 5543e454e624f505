' Pulls every Sundry Creditors ledger with a closing balance below zero from Tally over ODBC
' through ADO, and writes them to a new, formatted worksheet in the active workbook. The query's
' recordset feeds an Excel QueryTable on the new sheet. The sheet is then restyled and its rows
' pruned, and the Parent and Primary Group columns are dropped when their checkboxes are clear.
' The connection must be open before the recordset is built, and the recordset must exist before
' the QueryTable is added, so the steps run strictly in order.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.IO.Path
Imports System.Management

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any failure that no inner handler catches lands in the outer Catch, which ends the progress
    ''' bar and exits without a message.
    ''' </summary>
    Private Sub SundryCreditorsDrBal()
        Try

            Dim oconnection As Object = Nothing
            Dim ochapter As QueryTable
            Dim orecordset2 As Object = Nothing
            Dim process As Integer

            Try
                ' The DSN is chosen by process bitness: a pointer size of 4 means a 32-bit process
                ' and 8 means 64-bit, each with its own Tally ODBC data source.
                If IntPtr.Size = 4 Then
                    oconnection = CreateObject("ADODB.Connection")
                    oconnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oconnection = CreateObject("ADODB.Connection")
                    oconnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failed connection is reported as Tally not being open, and screen updating is
                ' restored before leaving.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            'Conneting to Ledger DB
            process = 1
            Try
                orecordset2 = CreateObject("ADODB.Recordset")
                orecordset2.CursorLocation = 3
                ' CursorLocation 3 is a client-side cursor, and the Open arguments 1 and 3 are a
                ' keyset cursor with optimistic locking. The Where clause already limits rows to
                ' Sundry Creditors with a closing balance below zero.
                orecordset2.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors' And $_ClosingBalance < 0", oconnection, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                ' The connection is closed here because the method exits before the normal close
                ' further down.
                If oconnection IsNot Nothing Then oconnection.Close()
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
                Globals.ThisAddIn.Application.ActiveSheet.Name = ("LL_SundryCreditorsWithDrBal")
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Excel rejects a duplicate sheet name, so a repeat run falls back to the base
                ' name plus the current millisecond, for example LL_SundryCreditorsWithDrBal_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = ("LL_SundryCreditorsWithDrBal" & "_" & Now.Millisecond)
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            'Shifting the Database data to Excel
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable on the active sheet takes the open recordset as its source and starts
            ' writing at A1, with the header row first.
            ochapter = Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=orecordset2, Destination:=Globals.ThisAddIn.Application.Worksheets.Item(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New System.Data.DataSet
            Try
                ' If Refresh fails, the connection is closed and the error is rethrown to the
                ' outer handler.
                ochapter.Refresh()
            Catch
                oconnection.Close()
                Throw
            End Try
            oconnection.Close()
            oconnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' This selects row 1 from A1 to the last contiguous filled cell on the right, and
                ' the Replace strips "$" from those header cells before the names are overwritten.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder _
                    :=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                'Changing Colum Names
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"

                'changing tab color
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Tab.ColorIndex = 33
                End With
                'Autofit the Excel Sheet
                With Globals.ThisAddIn.Application.ActiveSheet
                    .columns.autofit
                End With
                'Aligment Code
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                ' this code for freeze the pane
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                'Changing Text Allignment to Top and Centre
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow
                    .VerticalAlignment = XlVAlign.xlVAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow
                    .HorizontalAlignment = XlHAlign.xlHAlignCenter
                End With
                With Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font
                    .bold = True
                End With
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                'Changing format of Closing Balance Column
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    ' The Comma style formats column D, Closing Balance, as a number with
                    ' thousands separators.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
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

                ' LR counts the used rows including the header, so LR = 2 means exactly one data
                ' row.
                Dim LR As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    If LR = 2 Then
                        Dim VS As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        ' With a single row, the row is kept only if the D2 text contains a minus
                        ' sign. Otherwise row 2 is deleted.
                        If ((VS.Contains("-"))) Then

                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LR & "").Select
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                        End If

                    Else

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            ' With LR = 5, E2 gets "=IF(RC[-1]:R[3]C[-1]<0,TRUE,FALSE)", which
                            ' points at D2:D5. AutoFill then shifts these relative references for
                            ' each row down to E5.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & LR - 2 & "]C[-1]<0,TRUE,FALSE)"
                            'This code for Auto Fill
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LR & ""))
                            'This code for copy paste values
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LR & "").Select
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                            ' Pasting values replaces the formulas with fixed TRUE/FALSE results,
                            ' so they can be searched and the column can be deleted later.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False

                            ' When no "False" cell exists, Find returns Nothing and the chained
                            ' Select throws. The handler then removes helper column E and jumps
                            ' past the row deletion.
                            Try
                                'Selecting only those entries where there present debit value
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=XlFindLookIn.xlFormulas _
                                    , LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, SearchDirection:=XlSearchDirection.xlNext, MatchCase:= _
                                    False, SearchFormat:=False).select
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                                GoTo SkipDelete
                            End Try

                            'Deleting other value apart from debit value and its heading name
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LR & "").Select
                        ' The filter on column 4 leaves only rows above zero visible. Deleting the
                        ' selected rows 2 to LR while the filter is on removes those visible rows.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & LR & "").AutoFilter(Field:=4, Criteria1:=">0", Operator:=XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)

                    End If

' ShowAllData clears the filter criteria so that all remaining rows are visible. It raises an
' error when no filter is active, and the surrounding Catch absorbs that.
SkipDelete:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()

                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Column C is deleted before column B, so removing B cannot shift Primary
                    ' Group out of column C first.
                    If Chk_PrimaryGroup.Checked = False Then Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    If Chk_Parent.Checked = False Then Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try

                Try
                    'Show Message if there is no data
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' Errors from the formatting and pruning steps end the progress bar and restore
                ' alerts before exiting.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try
        Catch ex As Exception
            EndProgressBar()
            Exit Sub
        End Try
    End Sub

End Class
