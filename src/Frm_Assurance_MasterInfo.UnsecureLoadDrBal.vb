' Pulls ledgers from a Tally company over ODBC into a new Excel worksheet, keeping those in the
' Unsecured Loans primary group whose closing balance is below zero. UnsecureLoadDrBal opens an
' ADO connection, runs the query into a client-side recordset, and binds that recordset to a
' QueryTable whose refresh writes the rows at A1. It then releases the ADO objects through
' CloseAdoObject, which also sets the caller's variable to Nothing so later cleanup calls do
' nothing. Afterwards the sheet is renamed, given headers, formatted, pruned of rows that are not
' negative, and trimmed of optional columns according to two form checkboxes. It writes a "No
' Records Found" note when nothing remains, and sets the form fields CurrentSheetName and cDs
' along the way.
Imports Microsoft.Office.Tools.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Data
Imports System.Linq
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Partial Public Class Frm_Assurance_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' A failure while connecting or querying ends the progress bar, reports that Tally is not open
    ''' and returns before any sheet is added. Most formatting steps are wrapped so that one failing
    ''' step does not stop the rest. Any other error reaches the outer handlers, which end the
    ''' progress bar and show the error message.
    ''' </summary>
    Private Sub UnsecureLoadDrBal()
        ' These variables are left untyped, so they are Object and every ADO call on them is
        ' late-bound. They start as Nothing so the outer handler can pass them to CloseAdoObject
        ' even if creation never happened.
        Dim TallyConnection = Nothing
        Dim DBAAdodbRecordset = Nothing
        Try
            'Load only customer with having dr balance
            Dim DBAQueryTable As Excel.QueryTable 'unsecured loans with Dr balance
            Try
                ' ODBC data sources are registered separately for 32-bit and 64-bit processes, so
                ' the pointer size (4 or 8 bytes) picks the DSN that matches this process.
                If IntPtr.Size = 4 Then
                    TallyConnection = CreateObject("ADODB.Connection")
                    'This connection string is used in a 32-bit process
                    TallyConnection.Open("DSN=TallyODBC_9000;")

                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = CreateObject("ADODB.Connection")
                    'This connection string is used in a 64-bit process
                    TallyConnection.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' Screen updating is restored before leaving so Excel is not left frozen.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try

            Try
                DBAAdodbRecordset = CreateObject("ADODB.Recordset")
                ' 3 is ADO's client-side cursor location, so the whole result set is fetched into
                ' the recordset.
                DBAAdodbRecordset.CursorLocation = 3
                ' The query returns only ledgers whose primary group is exactly Unsecured Loans
                ' and whose closing balance is below zero. The trailing arguments are cursor type
                ' 1 (keyset) and lock type 3 (optimistic).
                DBAAdodbRecordset.Open("Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Unsecured Loans' And $_ClosingBalance < 0", TallyConnection, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' Both objects are released before the early exit, and the ByRef parameter sets
                ' each variable to Nothing.
                CloseAdoObject(DBAAdodbRecordset)
                CloseAdoObject(TallyConnection)
                Exit Sub
            End Try
            Try
                Call HttpReplace()
            Catch ex As Exception
            End Try

            ' The new sheet becomes the active sheet, which every later ActiveSheet call targets.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming fails when a sheet with this name already exists. The fallback appends
                ' the current millisecond, giving for example LL_UnsecuredLoansWithDrBal_437,
                ' which at 30 characters at most stays within Excel's 31-character limit.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_UnsecuredLoansWithDrBal"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_UnsecuredLoansWithDrBal" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Call Delimiters()
            Catch ex As Exception

            End Try

            ' The recordset itself serves as the query table's connection, and Refresh writes its
            ' rows starting at A1 of the active sheet. Only after that refresh can the recordset
            ' and connection be closed.
            DBAQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=DBAAdodbRecordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New System.Data.DataSet
            DBAQueryTable.Refresh()
            CloseAdoObject(DBAAdodbRecordset)
            TallyConnection.Close()
            TallyConnection = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Any $ is stripped from the header row, from A1 across to the last contiguous
                ' filled cell, before the four headers are written explicitly.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                'Naming the Headers
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Closing Balance"
                'Coloring Tab
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                'Columns Auto Fit
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes is set so that only the header row above it
                ' stays frozen.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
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
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                ' The count of used rows includes the header, so with data starting at row 1 it
                ' equals the last data row. For example, a header plus 9 ledgers gives 10.
                Dim LastRowIndex As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With exactly one data row, D2's text is checked for a minus sign: a balance
                    ' of -1500 keeps the row, while 200 deletes it.
                    If LastRowIndex = 2 Then
                        Dim str As String = Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Value
                        If str.Contains("-") Then
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRowIndex & "").Select()
                            Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                        End If
                    Else
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            ' For LastRowIndex 10 this writes =IF(RC[-1]:R[8]C[-1]<0,TRUE,FALSE)
                            ' in E2, spanning D2:D10. The autofill shifts the relative references
                            ' row by row, and pasting values then fixes column E as plain
                            ' TRUE/FALSE results.
                            Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(RC[-1]:R[" & LastRowIndex - 2 & "]C[-1]<0,TRUE,FALSE)"
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRowIndex & ""))

                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:E" & LastRowIndex & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
                            Globals.ThisAddIn.Application.CutCopyMode = False
                            Try
                                ' A FALSE marks a balance of zero or more. When no FALSE exists,
                                ' Find returns Nothing and Select raises, so the helper column is
                                ' dropped and row deletion is skipped.
                                Globals.ThisAddIn.Application.Selection.Find(What:="False", After:=Globals.ThisAddIn.Application.ActiveCell, LookIn:=Excel.XlFindLookIn.xlFormulas, LookAt:= _
                                Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, SearchDirection:= _
                                Excel.XlSearchDirection.xlNext, MatchCase:=False, SearchFormat:=False).Select()
                            Catch ex As Exception
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                                GoTo SkipDeleteRows
                            End Try
                            ' The helper column is removed before filtering so the filter range
                            ' covers only A to D.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                        Catch ex As Exception
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("E:E").Delete
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & LastRowIndex & "").Select()
                        ' Column D is filtered to values above zero while rows 2 through
                        ' LastRowIndex remain selected, and that selection is then deleted.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$D$" & LastRowIndex & "").AutoFilter(Field:=4, Criteria1:=">0", Operator:=Excel.XlAutoFilterOperator.xlAnd)
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=Excel.XlDirection.xlUp)
                    End If

SkipDeleteRows:
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The filter is cleared so every remaining row shows again. An error here, as
                    ' anywhere in this block, is swallowed.
                    Globals.ThisAddIn.Application.ActiveSheet.ShowAllData
                Catch ex As Exception

                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Primary Group (C) is removed before Parent (B) so that its letter still
                    ' points at the right column. Deleting B first would shift Primary Group into
                    ' B.
                    If Chk_PrimaryGroup.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete
                    End If
                    If Chk_Parent.Checked = False Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                'Show a message when no record is found
                Try
                    ' An empty row 2 across columns A to E means no ledger survived the query and
                    ' the pruning. In that case the whole sheet grid is cleared and a single note
                    ' is written.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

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
                ' Alerts are switched back on only on this error path; the normal path leaves them
                ' off.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch ex As Exception
            ' Because CloseAdoObject sets its argument to Nothing, any object already released
            ' earlier is skipped here.
            EndProgressBar()
            CloseAdoObject(DBAAdodbRecordset)
            CloseAdoObject(TallyConnection)
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes an ADO object if one is present and ignores any error from Close, such as closing an
    ''' object that is already closed. It then sets the caller's variable to Nothing through ByRef.
    ''' </summary>
    Private Sub CloseAdoObject(ByRef obj As Object)
        Try
            If obj IsNot Nothing Then obj.Close()
        Catch
        End Try
        obj = Nothing
    End Sub

End Class
