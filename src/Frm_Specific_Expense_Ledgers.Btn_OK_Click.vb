' Handles the form's OK button. It queries the ODBC source's LedgerUnderExpensesGroup table for
' the names ticked in the checked list that matches the selected radio button, and lands the rows
' on a newly added, active worksheet through an Excel QueryTable fed by an ADO recordset. Each
' branch renames the nine headers, splits the signed opening and closing balances into debit and
' credit columns, deletes the signed columns and formats the sheet. After the branches, any
' balance option left unticked removes its column pair by header name, and a last step moves
' Primary_Group next to Parent. Alerts and screen updating go off at the start; the early exits
' turn them back on before Exit Sub, and every other path turns them on at the end.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports System.Data.OleDb
Imports System.Math
Imports excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_Specific_Expense_Ledgers
    Inherits System.Windows.Forms.Form
    ''' <summary>The running add-in, which this class's code reads as ThisAddIn.Application.</summary>
    Private Shared ReadOnly Property ThisAddIn As ThisAddIn
        Get
            Return Globals.ThisAddIn
        End Get
    End Property

    ''' <summary>
    ''' The three radio branches are separate If blocks that share LCriteria and LSheetAdded. The
    ''' code after them, meaning balance-pair removal, the final Selection and the Primary_Group
    ''' move, works on whatever sheet is active, which is the sheet a branch added once any branch
    ''' has run.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        ' Kept off for the whole run so Excel prompts do not stop the renames, deletes and
        ' replaces, and the sheet does not redraw on every single cell write in the loops below.
        ThisAddIn.Application.DisplayAlerts = False
        ThisAddIn.Application.ScreenUpdating = False
        ' Becomes True only after Sheets.Add returns. The Try at the end reads it, so the
        ' Primary_Group move touches only a sheet this method created.
        Dim LSheetAdded As Boolean = False
        Try
            Dim LQuery As String = Nothing
            Dim LCriteria As String = Nothing
            Dim LSheetName As String = Nothing
            ' Nine fields in a fixed order that the header writes and column numbers below rely
            ' on: 1 name, 2 parent, 3 opening balance, 4 and 5 blank placeholders for the opening
            ' debit and credit, 6 closing balance, 7 and 8 placeholders for the closing debit and
            ' credit, 9 primary group. The placeholders reserve columns D, E, G and H so the split
            ' loop can fill them in place.
            LQuery = "$Name as [Name], $Parent as [Parent],$OpeningBalance,' ' as Opening_Debit,' ' as Opening_Credit, $_ClosingBalance,' ' as Closing_Debit, ' ' as Closing_Credit,$_PrimaryGroup as [Primary_Group]"
            ' Parent branch: criteria come from Chk_Grpledger and the new sheet is named
            ' Exp_Led_Parent.
            If Rb_Parent.Checked = True Then

                For j As Integer = 0 To Chk_Grpledger.CheckedItems.Count - 1
                    ' One equality test is added per ticked item, each followed by " OR ". Ticking
                    ' A and B gives $Name ="A" OR $Name ="B" OR  with a trailing OR that the trims
                    ' below remove.
                    LCriteria = LCriteria & "$Name =" & Chr(34) & "" & CType(Chk_Grpledger.CheckedItems.Item(j), String) & "" & Chr(34) & " OR "
                Next
                ' The three TrimEnd calls strip the trailing space, then R, then O. For $Name ="B"
                ' OR  the result is $Name ="B" followed by the space that stood before OR, and the
                ' trimming stops there, so letters inside the quoted names are never reached.
                LCriteria = LCriteria.TrimEnd(CType(" ", Char))
                LCriteria = LCriteria.TrimEnd(CType("R", Char))
                LCriteria = LCriteria.TrimEnd(CType("O", Char))
                ' Table name for the FROM clause, not a sheet name; the worksheet gets its own
                ' name after Sheets.Add.
                LSheetName = "LedgerUnderExpensesGroup"
                ' The progress bar starts only once the criteria string is built; each exit from
                ' this branch below ends it.
                STartProgressBar()
                Dim oConnection As Object = Nothing
                Dim oRecordSet As Object = Nothing
                Try
                    ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit process
                    ' and 8 in a 64-bit one, and each uses a DSN name of its own.
                    If IntPtr.Size = 4 Then
                        'Im a 32-bit process.
                        oConnection = CreateObject("ADODB.Connection")
                        oConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        'Im a 64-bit process.
                        oConnection = CreateObject("ADODB.Connection")
                        oConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to create or open the connection is reported as the source not
                    ' being open. Display settings are restored here because Exit Sub skips the
                    ' restore at the end of the method.
                    HttpReplace()
                    EndProgressBar()
                    ThisAddIn.Application.ScreenUpdating = True
                    ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim i As Integer = 1
                Try
                    ' The recordset is handed to QueryTables.Add further down, so it is not closed
                    ' in this method.
                    oRecordSet = CreateObject("ADODB.Recordset")
                    oRecordSet.CursorLocation = 3 'adUseClient
                    ' Cursor type 1 (keyset) and lock type 3 (optimistic) are passed as the ADO
                    ' numeric constants. With ticks A and B the statement reads Select <LQuery>
                    ' from  LedgerUnderExpensesGroup where $Name ="A" OR $Name ="B" with the
                    ' spaces the trim left.
                    oRecordSet.Open("Select " & LQuery & " from  " & LSheetName & " where " & LCriteria & " ",
                        oConnection, 1, 3)
                    Try
                        ' HttpReplace follows a successful open with its errors swallowed; in the
                        ' Catch path below it is called without that guard.
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    ThisAddIn.Application.ScreenUpdating = True
                    ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The connection opened above is closed before leaving, because no recordset
                    ' exists to use it.
                    oConnection.Close()
                    oConnection = Nothing
                    Exit Sub
                End Try
                Try
                    ' HttpReplace is called once more before the sheet is added, with any error
                    ' ignored.
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' Sheets.Add makes the new sheet the active one, and every ActiveSheet and
                ' unqualified Cells reference below depends on that staying so.
                ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                LSheetAdded = True
                Try
                    ' If the rename fails, for instance because a sheet already has this name, the
                    ' fallback appends the current millisecond (0 to 999), e.g.
                    ' Exp_Led_Parent_417. A failure of that rename is not caught here and goes to
                    ' the outer Catch.
                    ThisAddIn.Application.ActiveSheet.Name = "Exp_Led_Parent"
                Catch
                    ThisAddIn.Application.ActiveSheet.Name = "Exp_Led_Parent_" & CStr(Now.Millisecond)
                End Try
                Try
                    ' Errors from Delimiters are ignored so the import still runs.
                    Delimiters()
                Catch
                End Try
                ' The ADO recordset serves as the QueryTable's connection, with results anchored
                ' at A1 of the active sheet, which is looked up through its index. Refresh writes
                ' the rows to the sheet with the field names in row 1.
                Dim QT As excel.QueryTable = ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRecordSet, Destination:=ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                QT.Refresh()
                ' The rows are on the sheet once Refresh returns, and all later steps work only on
                ' cells, so the connection is closed here.
                oConnection.Close()
                oConnection = Nothing
                ' Inner Try: a failure anywhere in shaping the sheet jumps to the Catch below,
                ' which ends the progress bar and restores alerts, leaving the sheet as far as it
                ' got.
                Try
                    ThisAddIn.Application.DisplayAlerts = False
                    ThisAddIn.Application.Cells(1, 1).select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    ' Selects A1 through the last filled header cell to its right and strips every
                    ' $ that the field names carried into those headers.
                    ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    ' Fixed headers for the nine fields in LQuery order. The placeholder columns
                    ' are named here so the later searches for Op_Debit, Cb_Credit and
                    ' Primary_Group can find them.
                    ThisAddIn.Application.Cells(1, 1).value = "Name"
                    ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    ThisAddIn.Application.Cells(1, 3).value = "Opening Balance"
                    ThisAddIn.Application.Cells(1, 4).value = "Op_Debit"
                    ThisAddIn.Application.Cells(1, 5).value = "Op_Credit"
                    ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                    ThisAddIn.Application.Cells(1, 7).value = "Cb_Debit"
                    ThisAddIn.Application.Cells(1, 8).value = "Cb_Credit"
                    ThisAddIn.Application.Cells(1, 9).value = "Primary_Group"
                    ' The used range starts at A1 on this fresh sheet, so its row count is the
                    ' header plus one row per ledger. With no rows returned it is 1, and the loop
                    ' below does not run.
                    Dim rowsTotal As Integer = ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    Dim ColumnsTotal As Integer = ThisAddIn.Application.ActiveSheet.usedRange.columns.count
                    For i = 2 To rowsTotal
                        Try
                            ' Strictly positive balances go to the credit column and everything
                            ' else to debit as an absolute value. Opening 2500 gives Op_Credit
                            ' 2500 and Op_Debit 0; -1800 gives Op_Debit 1800 and Op_Credit 0; 0
                            ' gives 0 in both.
                            If ThisAddIn.Application.Cells(i, 3).value > 0 Then
                                ThisAddIn.Application.Cells(i, 5).value = ThisAddIn.Application.Cells(i, 3).value
                                ThisAddIn.Application.Cells(i, 4).value = 0
                            Else
                                ThisAddIn.Application.Cells(i, 5).value = 0
                                ThisAddIn.Application.Cells(i, 4).Value = Math.Abs(ThisAddIn.Application.Cells(i, 3).Value)
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' The same split for the closing balance in F into Cb_Debit (G) and
                            ' Cb_Credit (H): closing -450 gives Cb_Debit 450 and Cb_Credit 0.
                            If ThisAddIn.Application.Cells(i, 6).value > 0 Then
                                ThisAddIn.Application.Cells(i, 8).value = ThisAddIn.Application.Cells(i, 6).value
                                ThisAddIn.Application.Cells(i, 7).value = 0
                            Else
                                ThisAddIn.Application.Cells(i, 8).value = 0
                                ThisAddIn.Application.Cells(i, 7).value = Math.Abs(ThisAddIn.Application.Cells(i, 6).value)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' F is deleted first so that deleting C afterwards does not shift it; in the
                    ' other order the second delete would hit the old column G. The result is A
                    ' Name, B Parent, C Op_Debit, D Op_Credit, E Cb_Debit, F Cb_Credit, G
                    ' Primary_Group, which the C:F formats and the final move rely on.
                    ThisAddIn.Application.Cells(1, 6).entirecolumn.delete
                    ThisAddIn.Application.Cells(1, 3).entirecolumn.delete
                    ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' The whole used range is set to top and left here; the header row and the C:F
                    ' block are then given their own alignment further down.
                    ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes places the split above it,
                    ' keeping the header row in view while scrolling.
                    ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    ' Header row centred both ways and bold.
                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        ' C2:F2 widened to whole columns covers the four debit and credit columns.
                        ' Right alignment here overrides the left alignment set on the used range
                        ' above.
                        ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select
                        ThisAddIn.Application.Selection.entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Try
                            ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select()
                            ' Comma style is applied to the same four columns; a failure is
                            ' ignored so the filter still gets added.
                            ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            ThisAddIn.Application.Range("A1").Select
                            ' AutoFilter from A1 covers the contiguous block around it, giving
                            ' each header a filter drop-down.
                            ThisAddIn.Application.Selection.AutoFilter()

                        Catch ex As Exception

                        End Try
                        Try
                            ' Errors from these two calls are swallowed, so FreezeHeaderRow still
                            ' runs.
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch
                        End Try
                        FreezeHeaderRow()
                        ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        ' The form closes, but the handler keeps running: the unticked balance
                        ' pairs are still removed and Primary_Group is still moved afterwards.
                        Me.Close()
                    Catch
                    End Try
                    ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' Reached when shaping fails outside the innermost guarded steps; the sheet
                    ' stays as built so far.
                    EndProgressBar()
                    ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            End If
            ' Ledger branch: the same steps as the parent branch, with criteria taken from
            ' Chk_SelectLedger and the sheet named Exp_Ledger.
            If Rb_Ledger.Checked = True Then

                For j As Integer = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                    ' A single tick X gives $Name ="X" OR , which the trims reduce to $Name ="X"
                    ' plus one space.
                    LCriteria = LCriteria & "$Name =" & Chr(34) & "" & CType(Chk_SelectLedger.CheckedItems.Item(j), String) & "" & Chr(34) & " OR "
                Next
                LCriteria = LCriteria.TrimEnd(CType(" ", Char))
                LCriteria = LCriteria.TrimEnd(CType("R", Char))
                LCriteria = LCriteria.TrimEnd(CType("O", Char))
                LSheetName = "LedgerUnderExpensesGroup"
                ' Started after the criteria are built, ended on each exit below.
                STartProgressBar()
                Dim oConnection As Object = Nothing
                Dim oRecordSet As Object = Nothing
                Try
                    ' Chooses the DSN by bitness again for this branch, in the same way as the
                    ' parent branch.
                    If IntPtr.Size = 4 Then
                        'Im a 32-bit process.
                        oConnection = CreateObject("ADODB.Connection")
                        oConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        'Im a 64-bit process.
                        oConnection = CreateObject("ADODB.Connection")
                        oConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Early exit for this branch: the progress bar ends, display settings are
                    ' restored, the message is shown, then Exit Sub.
                    HttpReplace()
                    EndProgressBar()
                    ThisAddIn.Application.ScreenUpdating = True
                    ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim i As Integer = 1
                Try
                    oRecordSet = CreateObject("ADODB.Recordset")
                    oRecordSet.CursorLocation = 3 'adUseClient
                    ' The same cursor and lock settings and the same query shape as the parent
                    ' branch, against the same table.
                    oRecordSet.Open("Select " & LQuery & " from  " & LSheetName & " where " & LCriteria & " ",
                        oConnection, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    ThisAddIn.Application.ScreenUpdating = True
                    ThisAddIn.Application.DisplayAlerts = True
                    ' When the recordset fails, the open connection is closed before Exit Sub, as
                    ' in the parent branch.
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    oConnection.Close()
                    oConnection = Nothing
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' The new sheet becomes active; LSheetAdded then allows the final Primary_Group
                ' move.
                ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                LSheetAdded = True
                Try
                    ' Exp_Ledger, or Exp_Ledger_ plus the current millisecond when the rename
                    ' fails, e.g. Exp_Ledger_52.
                    ThisAddIn.Application.ActiveSheet.Name = "Exp_Ledger"
                Catch
                    ThisAddIn.Application.ActiveSheet.Name = "Exp_Ledger_" & CStr(Now.Millisecond)
                End Try
                Try
                    Delimiters()
                Catch
                End Try
                ' Import into A1 of the new active sheet; the connection is closed once Refresh
                ' has run.
                Dim QT As excel.QueryTable = ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRecordSet, Destination:=ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                QT.Refresh()
                oConnection.Close()
                oConnection = Nothing
                Try
                    ' Alerts are set off again here and set back on at the end of this block.
                    ThisAddIn.Application.DisplayAlerts = False
                    ThisAddIn.Application.Cells(1, 1).select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    ThisAddIn.Application.Cells(1, 1).value = "Name"
                    ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    ThisAddIn.Application.Cells(1, 3).value = "Opening Balance"
                    ThisAddIn.Application.Cells(1, 4).value = "Op_Debit"
                    ThisAddIn.Application.Cells(1, 5).value = "Op_Credit"
                    ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                    ThisAddIn.Application.Cells(1, 7).value = "Cb_Debit"
                    ThisAddIn.Application.Cells(1, 8).value = "Cb_Credit"
                    ThisAddIn.Application.Cells(1, 9).value = "Primary_Group"
                    ' Header plus data rows; the split loop starts at row 2 to skip the header.
                    Dim rowsTotal As Integer = ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    Dim ColumnsTotal As Integer = ThisAddIn.Application.ActiveSheet.usedRange.columns.count
                    For i = 2 To rowsTotal
                        Try
                            ' Only strictly positive values take the credit side, so an opening of
                            ' 0 lands as Op_Debit 0 with Op_Credit 0.
                            If ThisAddIn.Application.Cells(i, 3).value > 0 Then
                                ThisAddIn.Application.Cells(i, 5).value = ThisAddIn.Application.Cells(i, 3).value
                                ThisAddIn.Application.Cells(i, 4).value = 0
                            Else
                                ThisAddIn.Application.Cells(i, 5).value = 0
                                ThisAddIn.Application.Cells(i, 4).Value = Math.Abs(ThisAddIn.Application.Cells(i, 3).Value)
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            ' The closing balance splits the same way: 975 gives Cb_Credit 975 and
                            ' Cb_Debit 0.
                            If ThisAddIn.Application.Cells(i, 6).value > 0 Then
                                ThisAddIn.Application.Cells(i, 8).value = ThisAddIn.Application.Cells(i, 6).value
                                ThisAddIn.Application.Cells(i, 7).value = 0
                            Else
                                ThisAddIn.Application.Cells(i, 8).value = 0
                                ThisAddIn.Application.Cells(i, 7).value = Math.Abs(ThisAddIn.Application.Cells(i, 6).value)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' Right column first again, so the second delete removes the opening balance
                    ' and not a shifted column.
                    ThisAddIn.Application.Cells(1, 6).entirecolumn.delete
                    ThisAddIn.Application.Cells(1, 3).entirecolumn.delete
                    ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    ThisAddIn.Application.ActiveSheet.columns.autofit
                    ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        ' Right alignment and Comma style go to the four balance columns C:F left
                        ' after the two deletes.
                        ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select
                        ThisAddIn.Application.Selection.entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Try
                            ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select()
                            ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            ThisAddIn.Application.Range("A1").Select
                            ThisAddIn.Application.Selection.AutoFilter()

                        Catch ex As Exception

                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch
                        End Try
                        FreezeHeaderRow()

                        ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        ' Closes the form; the rest of the handler still runs.
                        Me.Close()
                    Catch
                    End Try
                    ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()
                    ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            End If
            ' Third branch, reading Chk_Containing. Its criteria are still exact $Name = equality
            ' tests, not partial matches, and the sheet is named Exp_Led_Contains.
            If Rb_Containing.Checked = True Then

                For j As Integer = 0 To Chk_Containing.CheckedItems.Count - 1
                    LCriteria = LCriteria & "$Name =" & Chr(34) & "" & CType(Chk_Containing.CheckedItems.Item(j), String) & "" & Chr(34) & " OR "
                Next
                ' The same three trims as the other branches turn the trailing " OR " into a
                ' single space.
                LCriteria = LCriteria.TrimEnd(CType(" ", Char))
                LCriteria = LCriteria.TrimEnd(CType("R", Char))
                LCriteria = LCriteria.TrimEnd(CType("O", Char))
                LSheetName = "LedgerUnderExpensesGroup"
                STartProgressBar()
                Dim oConnection As Object = Nothing
                Dim oRecordSet As Object = Nothing
                ' The connection is opened per branch; the one from an earlier branch was already
                ' closed after its Refresh.
                Try
                    If IntPtr.Size = 4 Then
                        'Im a 32-bit process.
                        oConnection = CreateObject("ADODB.Connection")
                        oConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        'Im a 64-bit process.
                        oConnection = CreateObject("ADODB.Connection")
                        oConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    ThisAddIn.Application.ScreenUpdating = True
                    ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim i As Integer = 1
                Try
                    oRecordSet = CreateObject("ADODB.Recordset")
                    oRecordSet.CursorLocation = 3 'adUseClient
                    oRecordSet.Open("Select " & LQuery & " from  " & LSheetName & " where " & LCriteria & " ",
                        oConnection, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' The recordset failed: the progress bar ends, settings are restored and the
                    ' connection is closed before Exit Sub.
                    HttpReplace()
                    EndProgressBar()
                    ThisAddIn.Application.ScreenUpdating = True
                    ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    oConnection.Close()
                    oConnection = Nothing
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                LSheetAdded = True
                Try
                    ThisAddIn.Application.ActiveSheet.Name = "Exp_Led_Contains"
                Catch
                    ' Fallback name with the millisecond suffix, e.g. Exp_Led_Contains_803.
                    ThisAddIn.Application.ActiveSheet.Name = "Exp_Led_Contains_" & CStr(Now.Millisecond)
                End Try
                Try
                    Delimiters()
                Catch
                End Try
                ' Same recordset-backed QueryTable into A1.
                Dim QT As excel.QueryTable = ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRecordSet, Destination:=ThisAddIn.Application.Worksheets(ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                QT.Refresh()
                oConnection.Close()
                oConnection = Nothing
                Try
                    ThisAddIn.Application.DisplayAlerts = False
                    ThisAddIn.Application.Cells(1, 1).select
                    ThisAddIn.Application.ActiveSheet.Range(ThisAddIn.Application.Selection, ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select
                    ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    ThisAddIn.Application.Cells(1, 1).value = "Name"
                    ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    ThisAddIn.Application.Cells(1, 3).value = "Opening Balance"
                    ThisAddIn.Application.Cells(1, 4).value = "Op_Debit"
                    ThisAddIn.Application.Cells(1, 5).value = "Op_Credit"
                    ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                    ThisAddIn.Application.Cells(1, 7).value = "Cb_Debit"
                    ThisAddIn.Application.Cells(1, 8).value = "Cb_Credit"
                    ThisAddIn.Application.Cells(1, 9).value = "Primary_Group"
                    Dim rowsTotal As Integer = ThisAddIn.Application.ActiveSheet.UsedRange.rows.count
                    Dim ColumnsTotal As Integer = ThisAddIn.Application.ActiveSheet.usedRange.columns.count
                    For i = 2 To rowsTotal
                        Try
                            ' Same credit-if-positive split as the other two branches, e.g.
                            ' opening -60 gives Op_Debit 60.
                            If ThisAddIn.Application.Cells(i, 3).value > 0 Then
                                ThisAddIn.Application.Cells(i, 5).value = ThisAddIn.Application.Cells(i, 3).value
                                ThisAddIn.Application.Cells(i, 4).value = 0
                            Else
                                ThisAddIn.Application.Cells(i, 5).value = 0
                                ThisAddIn.Application.Cells(i, 4).Value = Math.Abs(ThisAddIn.Application.Cells(i, 3).Value)
                            End If
                        Catch ex As Exception

                        End Try
                        Try
                            If ThisAddIn.Application.Cells(i, 6).value > 0 Then
                                ThisAddIn.Application.Cells(i, 8).value = ThisAddIn.Application.Cells(i, 6).value
                                ThisAddIn.Application.Cells(i, 7).value = 0
                            Else
                                ThisAddIn.Application.Cells(i, 8).value = 0
                                ThisAddIn.Application.Cells(i, 7).value = Math.Abs(ThisAddIn.Application.Cells(i, 6).value)
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                    ' After both deletes, Primary_Group sits in G, and the final block looks for
                    ' it by header.
                    ThisAddIn.Application.Cells(1, 6).entirecolumn.delete
                    ThisAddIn.Application.Cells(1, 3).entirecolumn.delete
                    ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    ThisAddIn.Application.ActiveSheet.columns.autofit
                    ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        ThisAddIn.Application.ActiveSheet.Range("C2:F2").Select
                        ThisAddIn.Application.Selection.entirecolumn.select
                        ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Try
                            ThisAddIn.Application.ActiveSheet.Columns("C:F").EntireColumn.Select()
                            ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            ThisAddIn.Application.Range("A1").Select
                            ThisAddIn.Application.Selection.AutoFilter()

                        Catch ex As Exception

                        End Try
                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch
                        End Try
                        FreezeHeaderRow()

                        ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        Me.Close()
                    Catch
                    End Try
                    ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    EndProgressBar()
                    ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            End If
            ' When Chk_ShowOpBal is unticked, columns headed Op_Debit or Op_Credit are deleted
            ' from the active sheet. Columns 20 down to 1 are scanned right to left so a delete
            ' only shifts columns already checked: with Op_Debit in C and Op_Credit in D, D goes
            ' at i = 4 and C at i = 3.
            If Chk_ShowOpBal.Checked = True Then
            Else
                Try
                    ThisAddIn.Application.ActiveSheet.Cells.Select()
                    ThisAddIn.Application.ScreenUpdating = False
                    ' Headers beyond column 20 are not examined.
                    For i As Integer = 20 To 1 Step -1
                        If ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Op_Debit" Then
                            ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            ThisAddIn.Application.Selection.Delete
                        End If
                        If ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Op_Credit" Then
                            ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            ThisAddIn.Application.Selection.Delete
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            ' The same header-driven removal for Cb_Debit and Cb_Credit. With both pairs removed,
            ' the sheet is Name, Parent, Primary_Group.
            If Chk_ShowClBal.Checked = True Then
            Else
                Try
                    ThisAddIn.Application.ActiveSheet.Cells.Select()
                    ThisAddIn.Application.ScreenUpdating = False
                    For i As Integer = 20 To 1 Step -1
                        If ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cb_Debit" Then
                            ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            ThisAddIn.Application.Selection.Delete
                        End If
                        If ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Cb_Credit" Then
                            ThisAddIn.Application.ActiveSheet.Columns(i).Select
                            ThisAddIn.Application.Selection.Delete
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
            ' Leaves A1 selected on the active sheet; the final block moves the selection to A2
            ' when a sheet was added.
            ThisAddIn.Application.Cells(1, 1).Select
        Catch ex As Exception
            ' Any exception not handled inside a branch is shown by its message text, including
            ' the TrimEnd failure when no item is ticked, since LCriteria is then still Nothing.
            ' Execution then goes on to the Primary_Group move and the final restore.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Try
            ' With both balance pairs kept, G holds Primary_Group, and cutting it into C places it
            ' right after Parent. This moves the four balance columns to D:G along with their
            ' formatting. It runs even when the main Try above ended early, but only once a sheet
            ' has been added. The column is found by its header, so a removed balance pair does
            ' not leave it behind.
            If LSheetAdded Then
                ' 7 is Primary_Group's column when both pairs are kept, and it stays the fallback
                ' when no header matches.
                Dim LGroupCol As Integer = 7
                For col As Integer = 20 To 1 Step -1
                    ' The scan overwrites the value on each match, so if the header appears more
                    ' than once the leftmost column wins.
                    If ThisAddIn.Application.ActiveSheet.Cells(1, col).Value = "Primary_Group" Then LGroupCol = col
                Next
                ' Only a column to the right of C is moved. With the opening pair removed,
                ' Primary_Group sits in E and moves to C, giving Name, Parent, Primary_Group,
                ' Cb_Debit, Cb_Credit. With both pairs removed it is already in C and nothing
                ' moves.
                If LGroupCol > 3 Then
                    ThisAddIn.Application.Columns(LGroupCol).Select
                    ' Cut followed by Insert at C with xlToRight moves the column rather than
                    ' copying it; the old C and everything after shift one place right.
                    ThisAddIn.Application.Selection.Cut()
                    ThisAddIn.Application.Columns("C:C").Select
                    ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
                End If
                ' The selection ends on A2, the first data cell under the frozen header.
                ThisAddIn.Application.Range("A2").Select()
            End If
        Catch ex As Exception

        End Try
        ' Final restore for every path that does not leave through an early Exit Sub, including
        ' when the main Try ended in its Catch.
        ThisAddIn.Application.DisplayAlerts = True
        ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
