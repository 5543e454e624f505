' Loads ledger names from an ODBC data source into the form's ledger combo box, checked list and
' autocomplete source, using a temporary Excel worksheet as the staging area. LoadValidLedger
' picks a source table from the radio buttons. It opens an ADODB connection and recordset, pours
' the rows onto a new sheet through a QueryTable, and copies the name column to the clipboard. It
' then splits that text into list items and deletes the sheet. Excel screen updating and alerts
' stay off throughout and are turned back on before every exit.
Imports Microsoft.Office.Interop
Partial Public Class Frm_IncomeExpenditure
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the ledger lists from scratch on each call. Both branches run the same steps and
    ''' differ only in the table queried: ListofAllLedgers when Rb_All_Ledgers is checked,
    ''' LedgerUnderExpensesGroup otherwise.
    ''' </summary>
    Public Sub LoadValidLedger()
        STartProgressBar()
        ' Screen updating and alerts stay off while sheets are added, filled and deleted. This
        ' hides the intermediate sheet and keeps the delete from asking for confirmation.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        ' lst and MySource are form-level and later filled with AddRange of the whole list. They
        ' must be cleared here, or a second load would stack a second copy of every name into the
        ' autocomplete source.
        lst.Clear()
        MySource.Clear()
        ' The placeholder is always item 0, so selecting index 0 at the end shows it and real
        ' ledgers start at index 1.
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        If Rb_All_Ledgers.Checked = True Then
            Try

                Dim strColName As String = Nothing
                Dim strField As String = Nothing
                Dim strTable As String = Nothing
                ' With strField left Nothing, the concatenation later builds "Select $Name as
                ' [Name] From  ListofAllLedgers", because Nothing joins as an empty string.
                strColName = "$Name as [Name]"
                strTable = "ListofAllLedgers"

                Dim objCN, objRS, objcmd
                objCN = Nothing
                objRS = Nothing
                Try
                    ' The data source name depends on process bitness: IntPtr.Size is 4 in a
                    ' 32-bit process and 8 in a 64-bit one, so the matching DSN is opened.
                    If (IntPtr.Size = 4) Then

                        objCN = CreateObject("ADODB.Connection")
                        objCN.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then

                        objCN = CreateObject("ADODB.Connection")
                        objCN.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception
                    ' This path leaves before the restore at the end of the method, so it stops
                    ' the progress bar and turns Excel's screen and alerts back on itself.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim iCNT As Integer
                iCNT = 1
                Try
                    objRS = CreateObject("ADODB.Recordset")
                    ' CursorLocation 3 is a client-side cursor. The Open arguments 1 and 3 request
                    ' a keyset cursor with optimistic locking.
                    objRS.CursorLocation = 3
                    objRS.Open("Select " & strColName & " From  " & strTable & "" & strField & "", objCN, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The connection is already open when the query fails, so it is closed before
                    ' the early exit.
                    objCN.Close()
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
                ' Sheets.Add makes the new sheet active, which is why the lines below can reach it
                ' through ActiveSheet and its index.
                Dim TempSheet1 As Object = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming fails if a sheet called "Ledgers" already exists. The error is
                    ' swallowed and the sheet keeps Excel's default name, which is harmless
                    ' because the sheet is deleted later.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Ledgers"
                Catch ex As Exception
                End Try

                Dim starth As Object = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables

                ' The QueryTable takes the open recordset as its connection and targets A1 of the
                ' new sheet. The header lands in row 1 and each ledger name goes down column A.
                Dim qtb As Excel.QueryTable = starth.Add(Connection:=objRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                cDs = New DataSet

                ' Refresh writes the recordset rows onto the new sheet from A1, so it must run
                ' before the connection is closed; the connection is closed also when it fails.
                Try
                    qtb.Refresh()
                Finally
                    objCN.Close()
                End Try
                objCN = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' End(xlToRight) extends the selection to the last filled cell in row 1, so
                    ' the "$" removal touches only the header cells.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    strColName = "$Name as [Name]"

                    ' A1 is then overwritten with "Name" outright, so the header is fixed whatever
                    ' the replace left in it.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                    ' End(xlDown) stops at the first blank cell below A2, so only the unbroken run
                    ' of names is copied.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy
                    ' Copying the range puts it on the clipboard as text with one cell per line.
                    ' Reading it back turns the column into a single string.
                    Dim _cliptext As String = Clipboard.GetText()
                    Try
                        ' Double quotes are stripped and the ends trimmed, so a trailing line
                        ' break after the last cell is dropped before splitting.
                        _cliptext = _cliptext.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try

                        If _cliptext <> Nothing Then
                            ' Example: "Cash\r\nBank\r\nCash" splits into three lines. Cash and
                            ' Bank are added, and the second Cash is skipped by the Contains
                            ' check.
                            Dim linesToWrite As String() = _cliptext.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each line As String In linesToWrite
                                ' Duplicates are tested against the combo box, which also holds
                                ' the placeholder. A name equal to the placeholder text would
                                ' therefore be skipped too.
                                If Cbo_LedgerName.Items.Contains(line) Then
                                    Continue For
                                End If
                                ' In Visual Basic an empty string equals Nothing, so blank lines
                                ' are dropped here.
                                If line = Nothing Then
                                    Continue For
                                End If
                                ' The three targets receive names in the same order and without
                                ' duplicates, so their contents stay aligned.
                                Chk_SelectLedger.Items.Add(line)
                                Cbo_LedgerName.Items.Add(line)
                                lst.Add(line)
                            Next
                            Try
                                MySource.AddRange(lst.ToArray)
                                ' Autocomplete only offers names when the mode is set and the
                                ' source is CustomSource, pointed at MySource.
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception
                            End Try
                        End If
                        ' Selecting index 0 leaves the placeholder showing, even when no names
                        ' were loaded.
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' The temporary sheet is selected and then deleted through the window's
                    ' selected sheets. With alerts off, Excel does not ask to confirm.
                    TempSheet1.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    ' On failure the temporary sheet is deleted, the screen and alerts are turned
                    ' back on and the error is shown here.
                    EndProgressBar()
                    ' Because the failure may happen after rows were written, the temporary sheet
                    ' is removed here as well.
                    TempSheet1.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' An error escaping to this level only stops the progress bar. Excel's settings
                ' are still restored by the lines at the end of the method.
                EndProgressBar()
            End Try
        Else
            Try

                Dim strColName As String = Nothing
                Dim strField As String = Nothing
                Dim strTable As String = Nothing
                strColName = "$Name as [Name]"
                ' Same steps as the first branch, but only ledgers from LedgerUnderExpensesGroup
                ' are listed.
                strTable = "LedgerUnderExpensesGroup"

                Dim objCN, objRS, objcmd
                objCN = Nothing
                objRS = Nothing
                Try
                    ' Bitness selects the 32-bit or 64-bit DSN exactly as in the first branch.
                    If (IntPtr.Size = 4) Then

                        objCN = CreateObject("ADODB.Connection")
                        objCN.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then

                        objCN = CreateObject("ADODB.Connection")
                        objCN.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim iCNT As Integer
                iCNT = 1
                Try
                    objRS = CreateObject("ADODB.Recordset")
                    objRS.CursorLocation = 3
                    objRS.Open("Select " & strColName & " From  " & strTable & "" & strField & "", objCN, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The open connection is closed before the early exit, and Excel's state is
                    ' restored in place of the end-of-method restore.
                    objCN.Close()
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
                Dim starth As Object = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables
                ' The QueryTable writes the recordset to A1 of the newly added, active sheet.
                Dim qtb As Excel.QueryTable = starth.Add(Connection:=objRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet

                Try
                    ' The connection is closed in Finally whether the refresh succeeds or throws.
                    qtb.Refresh()
                Finally
                    objCN.Close()
                End Try
                objCN = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    strColName = "$Name as [Name]"

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select

                    ' Copies the contiguous names below the header so they can be read back as
                    ' clipboard text.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Copy
                    Dim _cliptext As String = Clipboard.GetText()
                    Try
                        _cliptext = _cliptext.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try

                        If _cliptext <> Nothing Then
                            Dim linesToWrite As String() = _cliptext.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each line As String In linesToWrite
                                ' The duplicate and blank-line checks behave exactly as in the
                                ' first branch.
                                If Cbo_LedgerName.Items.Contains(line) Then
                                    Continue For
                                End If
                                If line = Nothing Then
                                    Continue For
                                End If
                                Chk_SelectLedger.Items.Add(line)
                                Cbo_LedgerName.Items.Add(line)
                                lst.Add(line)
                            Next
                            Try
                                MySource.AddRange(lst.ToArray)
                                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception
                            End Try
                        End If
                        ' The placeholder is left selected after loading.
                        Cbo_LedgerName.SelectedIndex = 0
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Deleting through the selected sheets removes the staging sheet without a
                    ' prompt, because alerts are off.
                    TempSheet2.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                    ' On failure the staging sheet is deleted, Excel's settings are restored and
                    ' the error message is shown.
                    TempSheet2.Delete()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            End Try
        End If
        ' Reached on every path except the early Exit Sub branches, which restore these settings
        ' themselves.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
