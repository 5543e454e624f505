' Fills the form's ledger pickers with ledger names read over ODBC through ADO, using the active
' Excel workbook as a staging area. LoadValidLedger picks one of three queries from the radio
' buttons and the optional primary-group filter, opens a recordset on it, and drops the rows into
' a temporary worksheet through a QueryTable. The names are then copied out of column A through
' the clipboard, split into lines and added to Chk_SelectLedger, Cbo_LedgerName, lst and the
' autocomplete source MySource, all of which are cleared first, skipping blanks and repeats. The
' temporary sheet is then deleted. Excel's ScreenUpdating and DisplayAlerts are switched off for
' the run and switched back on at the end or before each early exit.
Imports ADOX
Imports System.Data
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every branch follows the same order: connect, query, stage the rows in a sheet, harvest the
    ''' names, delete the sheet. Each branch has an outer Try whose Catch only ends the progress
    ''' bar, so the method falls through to the final restore lines. If no radio button is checked,
    ''' the combo is left holding only the placeholder.
    ''' </summary>
    Public Sub LoadValidLedger()
        ' Each exit path below calls EndProgressBar, so this start is always paired with an end.
        STartProgressBar()
        ' With redraw and alerts off, the sheet is added, filled, selected and deleted without
        ' flicker and without Excel prompts.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Clearing both controls, lst and MySource first makes each call rebuild the lists from
        ' scratch instead of appending to the names from an earlier run.
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()

        lst.Clear()
        MySource.Clear()
        ' The placeholder takes index 0, which the later SelectedIndex = 0 selects. The duplicate
        ' check tests Cbo_LedgerName.Items, so a ledger whose name equals this text would be
        ' skipped.
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim STRLEDGERS As String = Nothing
                Dim STRCOMPANY As String = Nothing
                Dim STRSHEETNAME As String = Nothing
                ' Only $Name is selected, aliased as [Name], so the staged sheet holds a single
                ' column of names under one header row.
                STRLEDGERS = "$Name as [Name]"
                STRSHEETNAME = "ListofAllLedgers"
                Dim connection1 As Object = Nothing
                Dim rs1 As Object = Nothing
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matches the bitness of the host Excel process. An ODBC driver must match the
                    ' process that loads it.
                    If IntPtr.Size = 4 Then
                        connection1 = CreateObject("ADODB.Connection")
                        connection1.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        connection1 = CreateObject("ADODB.Connection")
                        connection1.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Dim i As Integer = 1
                Try
                    rs1 = CreateObject("ADODB.Recordset")
                    ' For ADO, CursorLocation 3 is adUseClient, and the arguments 1 and 3 passed
                    ' to each Open below are adOpenKeyset and adLockOptimistic.
                    rs1.CursorLocation = 3
                    If Chk_PrimaryGroup.Checked = True Then
                        Dim PrimaryGroup As String = Nothing
                        ' If no primary group is selected, SelectedItem is Nothing and ToString
                        ' throws. The Catch below then reports it with the same connection
                        ' message.
                        PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString
                        If PrimaryGroup = "All" Then
                            ' A ledger passes if any one of opening balance, this-year balance,
                            ' cash inflow or cash outflow is nonzero. For example, a ledger with
                            ' opening balance 0 and cash inflow 500 is listed.
                            rs1.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", connection1, 1, 3)
                        Else
                            ' A specific group is matched by equality, with the name wrapped in
                            ' double quotes, and without the balance filter. Its ledgers are
                            ' therefore listed even when all four values are zero.
                            rs1.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $_PrimaryGroup = " & Chr(34) & PrimaryGroup & Chr(34) & "", connection1, 1, 3)
                        End If
                    Else
                        rs1.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", connection1, 1, 3)
                    End If
                    ' Exceptions from HttpReplace are swallowed here and at each later call, so it
                    ' never stops the load.
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' A failed Open closes the connection before the early exit.
                    If connection1 IsNot Nothing Then connection1.Close()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                ' Alerts and redraw are switched off again right before the temporary sheet is
                ' added, so its creation and later deletion stay silent.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Sheets.Add inserts a new sheet and makes it active, so ActiveSheet below refers
                ' to it. TempSheet1 keeps a reference for the deletion.
                Dim TempSheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming fails if the workbook already has a sheet called Ledgers. The error
                    ' is ignored and the sheet keeps Excel's default name, which changes nothing
                    ' later, since the code uses ActiveSheet and TempSheet1 rather than the name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception

                End Try
                ' The QueryTable takes the open recordset as its source and is anchored at A1 of
                ' the new active sheet. No rows appear until Refresh runs.
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rs1, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                Try
                    ' If Refresh fails, the temporary sheet is deleted and the exception is
                    ' rethrown to this branch's outer Catch. Finally closes the connection either
                    ' way, so it stays open only while the sheet is filled.
                    qt.Refresh()
                Catch
                    TempSheet1.Delete()
                    Throw
                Finally
                    connection1.Close()
                    connection1 = Nothing
                End Try
                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' From A1, End(xlToRight) extends the selection across the contiguous header
                    ' cells. With the one-column query this is normally A1 alone.
                    Dim irange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                    irange.Select()

                    ' xlPart removes "$" wherever it occurs inside each selected cell. A1 is then
                    ' overwritten with "Name" whatever the header held.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                        SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    STRLEDGERS = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The range runs from A2 down to the cell End(xlDown) reaches, which is the
                    ' end of the contiguous block of names.
                    Dim StrSearchRange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown))
                    StrSearchRange.Select()
                    ' Copy puts the range on the clipboard as text, one line per row, and GetText
                    ' reads it back. The names travel from the sheet to the form through the
                    ' system clipboard, replacing whatever it held.
                    Globals.ThisAddIn.Application.Selection.Copy()

                    Dim str As String = Clipboard.GetText
                    Try
                        ' Every double quote is removed and the ends are trimmed, which drops any
                        ' trailing line break. For example, "Cash", "Bank", "Cash" copied as three
                        ' lines become three entries, and only Cash and Bank are added, because
                        ' the second Cash is already in the combo.
                        str = str.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try

                        ' In Visual Basic, comparing a String to Nothing with = is also true for
                        ' an empty string. So empty clipboard text adds no names, and the item
                        ' check below skips blank lines by the same rule.
                        If str = Nothing Then
                        Else
                            ' StringSplitOptions.None keeps empty entries, which the loop then
                            ' skips.
                            Dim strArr() = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each item As String In strArr
                                ' Because the test is against Cbo_LedgerName, each name is added
                                ' to the checklist, the combo and lst together or not at all,
                                ' keeping the three in step and free of repeats.
                                If Cbo_LedgerName.Items.Contains(item) Then
                                    Continue For
                                ElseIf item = Nothing Then
                                    Continue For
                                Else
                                    Chk_SelectLedger.Items.Add(item.ToString)
                                    Cbo_LedgerName.Items.Add(item.ToString)
                                    lst.Add(item.ToString)
                                End If
                            Next
                            Try
                                ' MySource was cleared at the start, so after AddRange it holds
                                ' exactly this call's names. The combo then suggests and appends
                                ' completions from it.
                                MySource.AddRange(lst.ToArray())
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

                            Catch ex As Exception

                            End Try
                        End If
                        ' Selects the placeholder, whether or not any names were added.
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected and the selected sheets are deleted. With
                    ' DisplayAlerts off, Excel does not ask for confirmation.
                    TempSheet1.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()

                Catch ex As Exception
                    ' On a failure while harvesting names, the temporary sheet is removed if
                    ' possible, Excel's settings are restored and the error text is shown.
                    EndProgressBar()
                    Try
                        TempSheet1.Delete()
                    Catch
                    End Try
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' Reached by anything not handled above, including a rethrown Refresh failure. The
                ' restore lines at the end of the method still run afterwards.
                EndProgressBar()
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim STRLEDGERS As String = Nothing
                Dim STRCOMPANY As String = Nothing
                Dim STRSHEETNAME As String = Nothing
                STRLEDGERS = "$Name as [Name]"
                STRSHEETNAME = "LedgerUnderExpensesGroup"
                Dim cn As Object = Nothing
                Dim rs As Object = Nothing
                Try

                    If IntPtr.Size = 4 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Dim i As Integer = 1
                Try
                    rs = CreateObject("ADODB.Recordset")
                    ' Same ADO settings as the all-ledgers branch: client-side cursor, keyset
                    ' cursor, optimistic locking.
                    rs.CursorLocation = 3
                    If Chk_PrimaryGroup.Checked = True Then
                        Dim PrimaryGroup As String = Nothing
                        ' As above, a missing selection throws here and is reported through the
                        ' connection message.
                        PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString
                        If PrimaryGroup = "All" Then
                            rs.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", cn, 1, 3)
                        Else
                            ' A group name containing a period is matched with the Contains
                            ' operator, and any other name by equality. Neither case adds the
                            ' balance filter.
                            If PrimaryGroup.Contains(".") Then
                                rs.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $_PrimaryGroup Contains " & Chr(34) & PrimaryGroup & Chr(34) & "", cn, 1, 3)
                            Else
                                rs.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $_PrimaryGroup = " & Chr(34) & PrimaryGroup & Chr(34) & "", cn, 1, 3)
                            End If

                        End If
                    Else
                        rs.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0", cn, 1, 3)
                    End If

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim TempSheet2 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception

                End Try
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rs, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                ' Refresh pulls the rows into the sheet, and the connection is then closed, since
                ' the staged rows no longer need it.
                qt.Refresh()

                cn.Close()
                cn = Nothing
                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Dim irange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                    irange.Select()

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                        SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    STRLEDGERS = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Dim StrSearchRange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown))
                    StrSearchRange.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()

                    ' From here the name harvesting is the same clipboard-and-split sequence as in
                    ' the all-ledgers branch.
                    Dim str As String = Clipboard.GetText
                    Try
                        str = str.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try

                        If str = Nothing Then
                        Else
                            Dim strArr() = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each item As String In strArr
                                ' Same duplicate and blank checks as above, so a name already in
                                ' the combo, including one from this same result, is skipped.
                                If Cbo_LedgerName.Items.Contains(item) Then
                                    Continue For
                                ElseIf item = Nothing Then
                                    Continue For
                                Else
                                    Chk_SelectLedger.Items.Add(item.ToString)
                                    Cbo_LedgerName.Items.Add(item.ToString)
                                    lst.Add(item.ToString)
                                End If
                            Next
                            Try
                                MySource.AddRange(lst.ToArray())
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

                            Catch ex As Exception

                            End Try
                        End If
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Deletes the temporary sheet silently, because DisplayAlerts was set to False
                    ' just before.
                    TempSheet2.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()

                Catch ex As Exception
                    ' This handler restores Excel's settings and ends the progress bar without
                    ' showing a message.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                EndProgressBar()

            Catch ex As Exception
                EndProgressBar()
            End Try
        ElseIf Rb_Revenue.Checked = True Then
            Try
                Dim STRLEDGERS As String = Nothing
                Dim STRCOMPANY As String = Nothing
                Dim STRSHEETNAME As String = Nothing
                STRLEDGERS = "$Name as [Name]"
                STRSHEETNAME = "ListofAllLedgers"
                Dim connection1 As Object = Nothing
                Dim rs1 As Object = Nothing
                Try

                    If IntPtr.Size = 4 Then
                        connection1 = CreateObject("ADODB.Connection")
                        connection1.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        connection1 = CreateObject("ADODB.Connection")
                        connection1.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Dim i As Integer = 1
                Try
                    rs1 = CreateObject("ADODB.Recordset")
                    rs1.CursorLocation = 3
                    If Chk_PrimaryGroup.Checked = True Then
                        Dim PrimaryGroup As String = Nothing
                        PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString
                        If PrimaryGroup = "All" Then
                            ' Both parenthesised conditions must hold. A Sales Accounts ledger
                            ' with all four values zero is excluded, as is a ledger in any group
                            ' outside the six, whatever its balance.
                            rs1.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)", connection1, 1, 3)
                        Else
                            ' A specific group replaces the six-group list entirely, matched with
                            ' Contains when it has a period and with equality otherwise, without
                            ' the balance filter.
                            If PrimaryGroup.Contains(".") Then
                                rs1.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $_PrimaryGroup Contains " & Chr(34) & PrimaryGroup & Chr(34) & "", connection1, 1, 3)
                            Else
                                rs1.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where $_PrimaryGroup = " & Chr(34) & PrimaryGroup & Chr(34) & "", connection1, 1, 3)
                            End If

                        End If
                    Else
                        rs1.Open("Select " & STRLEDGERS & " From  " & STRSHEETNAME & " Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)", connection1, 1, 3)
                    End If
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' The staging, Refresh, header cleanup and name harvesting below repeat the
                ' expense branch's sequence.
                Dim TempSheet3 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception

                End Try
                Dim qt As QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(rs1, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                ' Refresh fills the temporary sheet from the recordset before the connection is
                ' closed.
                qt.Refresh()

                connection1.Close()
                connection1 = Nothing
                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Dim irange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                    irange.Select()

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, _
                        SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                    STRLEDGERS = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Dim StrSearchRange = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlDown))
                    StrSearchRange.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()

                    ' The names come back from the clipboard, are cleaned of quotes and trimmed,
                    ' then split and added under the same rules as the other branches.
                    Dim str As String = Clipboard.GetText
                    Try
                        str = str.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try

                        If str = Nothing Then
                        Else
                            Dim strArr() = str.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each item As String In strArr
                                If Cbo_LedgerName.Items.Contains(item) Then
                                    Continue For
                                ElseIf item = Nothing Then
                                    Continue For
                                Else
                                    Chk_SelectLedger.Items.Add(item.ToString)
                                    Cbo_LedgerName.Items.Add(item.ToString)
                                    lst.Add(item.ToString)
                                End If
                            Next
                            Try
                                MySource.AddRange(lst.ToArray())
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

                            Catch ex As Exception

                            End Try
                        End If
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    TempSheet3.Select()
                    ' Removes the temporary sheet, leaving the workbook's other sheets unchanged.
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()

                Catch ex As Exception
                    ' Restores Excel's settings without a message, as in the expense branch.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try
        End If


        ' Reached after every branch, including when no radio button is checked and after a
        ' branch's outer Catch. The early-exit paths restore these settings themselves.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


End Class
