' Lets the user pick one or more group or parent names read from an ODBC data source, and leaves
' the checked names in the shared list DB_PriGrp_List. On load, one of two loaders fills a checked
' list box and a combo box. Each loader runs its query through ADO and writes the recordset to a
' temporary worksheet with a query table. It then copies the result column through the clipboard,
' splits it into lines and adds each new non-blank line to both controls and to the autocomplete
' source. Choosing a name in the combo box checks it in the list; OK copies the checked items into
' DB_PriGrp_List and Cancel empties it. Excel screen updating and alerts are off while a loader
' runs and are turned back on at its end.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Windows.Forms.DataVisualization.Charting
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
''' <summary>
''' The form returns nothing itself; its result is the contents of the shared DB_PriGrp_List when it
''' closes.
''' </summary>
Public Class Frm_SelectLedgerBasedOnParent_InEM
    ''' <summary>
    ''' Names added by the current load, in query order. It is cleared at the start of each loader
    ''' so a second load does not add them twice, then copied into MySource.
    ''' </summary>
    Dim lst As New List(Of String)
    ''' <summary>
    ''' Autocomplete source for Cbo_ParentName, refilled from lst after each load. It holds the same
    ''' names as the checklist and never the prompt entry.
    ''' </summary>
    Dim MySource As New AutoCompleteStringCollection
    ''' <summary>
    ''' Picks the loader from the shared flag InOutFlow_StatementStatus. The exact string "True"
    ''' loads the Bank/Cash group names; any other value, Nothing included, goes to LoadGroup, which
    ''' loads nothing unless DB_Ledgers_Status is "All" or "Expense".
    ''' </summary>
    Private Sub Frm_SelectLedgerBasedOnParent_InEM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If InOutFlow_StatementStatus = "True" Then
            Load_Parent()
            Exit Sub
        Else
            LoadGroup()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Empties DB_PriGrp_List before closing, so a cancelled dialog leaves no names from an earlier
    ''' selection.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        DB_PriGrp_List.Clear()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Replaces DB_PriGrp_List with the text of every checked item, in list order. With nothing
    ''' checked the list ends empty, the same result as Cancel.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click

        Try
            DB_PriGrp_List.Clear()
            For i As Integer = 0 To Chk_SelectParent.CheckedItems.Count - 1
                DB_PriGrp_List.Add(Chk_SelectParent.CheckedItems.Item(i).ToString)
            Next

            Me.Close()

        Catch ex As Exception
            ' Any error while copying still closes the form, leaving whatever names were added
            ' before the failure.
            Me.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Checking Chk_SelectAll passes the checklist to SelectAll and clearing it passes it to
    ''' UnSelectAll; the ElseIf covers the only other Boolean state.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            Call SelectAll(Chk_SelectParent)
        ElseIf Chk_SelectAll.Checked = False Then
            Call UnSelectAll(Chk_SelectParent)
        End If

    End Sub
    ''' <summary>
    ''' Fills the checklist and combo box from one of two queries chosen by DB_Ledgers_Status: "All"
    ''' reads group names and "Expense" reads the parent of each expense ledger. Both branches
    ''' connect, open a recordset, write it to a temporary sheet, read column A from row 2 down
    ''' through the clipboard, add each name once to the controls and delete the sheet. Any other
    ''' status leaves only the prompt in the combo box.
    ''' </summary>
    Private Sub LoadGroup()
        ' Updating and alerts stay off for the whole load. Each early exit turns them back on
        ' itself, and the normal path restores them at the end.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Chk_SelectParent.Items.Clear()
        Cbo_ParentName.Items.Clear()

        lst.Clear()
        MySource.Clear()
        ' The prompt always sits at index 0 of the combo box, ahead of the loaded names, and is
        ' never added to the checklist.
        Cbo_ParentName.Items.Add("--Please Select parent Name--")
        If DB_Ledgers_Status = "All" Then
            Dim TmpSheet As Excel.Worksheet = Nothing
            Try
                Dim DB_ColumnName As String = Nothing
                Dim DB_ValueColumn As String = Nothing
                Dim DB_TableName As String = Nothing
                DB_ColumnName = "$Name as [Name]"
                DB_TableName = "Groups"

                Dim QT As Excel.QueryTable
                Dim DB_cn As Object = Nothing
                Dim DB_rs As Object = Nothing
                Dim DB_rowcnt As Integer
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' opened matches the bitness of the ODBC driver the process can load.
                    If IntPtr.Size = 4 Then
                        ' 32 bit
                        DB_cn = CreateObject("ADODB.Connection")
                        DB_cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        '64 bit
                        DB_cn = CreateObject("ADODB.Connection")
                        DB_cn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' A failed connection ends the load before any sheet is created, so nothing
                    ' needs deleting here.
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                DB_rowcnt = 1
                Try
                    DB_rs = CreateObject("ADODB.Recordset")
                    ' 3 sets a client-side cursor; the Open arguments 1 and 3 ask ADO for a keyset
                    ' cursor with optimistic locking.
                    DB_rs.CursorLocation = 3
                    ' When DB_PriGrp_Status is "True" and DB_PriGrp_Name is anything but "All",
                    ' only rows whose $_PrimaryGroup equals that name are returned.
                    If DB_PriGrp_Status = "True" Then
                        Dim DB_PriGrp_GetName As String = Nothing
                        DB_PriGrp_GetName = DB_PriGrp_Name
                        If DB_PriGrp_GetName = "All" Then
                            DB_rs.Open("Select " & DB_ColumnName & " From  " & DB_TableName & "" & "", DB_cn, 1, 3)
                        Else
                            ' Doubling each single quote keeps the name inside the SQL literal:
                            ' Director's Fees is sent as 'Director''s Fees'.
                            DB_rs.Open("Select " & DB_ColumnName & " From  " & DB_TableName & " Where $_PrimaryGroup = '" & Replace(DB_PriGrp_GetName, "'", "''") & "'" & "", DB_cn, 1, 3)
                        End If
                    Else
                        DB_rs.Open("Select " & DB_ColumnName & " From  " & DB_TableName & "" & "", DB_cn, 1, 3)

                    End If
                    ' Errors from HttpReplace are swallowed here and at each later call, so it
                    ' never stops the load.
                    Try
                        HttpReplace()
                    Catch e As Exception
                    End Try
                Catch ex As Exception
                    ' The connection is already open at this point, so it is closed before the
                    ' failure is reported and the method returns.
                    DB_cn.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                ' Sheets.Add inserts the new sheet and makes it active, which the later
                ' ActiveSheet, Cells and Selection calls rely on.
                TmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    ' Renaming fails if the workbook already has a sheet called "Groups", and that
                    ' error is ignored. The later Select and Delete use the sheet added here, so
                    ' an existing sheet of that name is left alone.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch e As Exception

                End Try
                ' The query table writes the recordset from A1 onward, with the field names in row
                ' 1 and one row per record below.
                QT = TmpSheet.QueryTables.Add(Connection:=DB_rs, Destination:=TmpSheet.Range("A1"))
                cDs = New DataSet()
                Try
                    ' If the refresh fails, the connection is closed and the error is rethrown to
                    ' the outer Catch, which deletes the temporary sheet and shows the message.
                    QT.Refresh()
                Catch
                    DB_cn.Close()
                    Throw
                End Try
                ' After the refresh the data lives on the sheet, so the connection is no longer
                ' needed.
                DB_cn.Close()
                DB_cn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' Strips "$" from the header cells, from A1 to the last filled cell on its
                    ' right. The header is then overwritten and row 1 is skipped when reading, so
                    ' only data rows reach the lists.
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Dim iRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                                     Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    iRange.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End With

                    DB_ColumnName = "$Name as [Name]"

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                    ' From A2, End(xlDown) reaches the last filled cell of the block. With a
                    ' single data row it runs to the bottom of the sheet instead, and those empty
                    ' rows become blank lines that the loop below skips.
                    Dim iRange1 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                                 Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                    iRange1.Select()
                    ' The range is read as clipboard text, one row per line, which replaces
                    ' whatever the user had copied.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim Cash As String = Clipboard.GetText


                    Try

                        ' Excel wraps cell text that holds quotes or line breaks in quotes when
                        ' copying, so these are removed. Trim drops the trailing line break so the
                        ' last split element is not an empty string.
                        Cash = Cash.Replace("""", "").Trim

                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try
                        ' In Visual Basic an empty String equals Nothing, so an empty result and a
                        ' missing clipboard text both skip the loop and leave only the prompt.
                        If Cash = Nothing Then
                        Else
                            Dim Lines As String() = Cash.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each line As String In Lines
                                ' Each name is added once: Contains checks the checklist, which
                                ' grows inside this loop, so a later repeat in the column is
                                ' dropped; blank lines are dropped too. For the lines Rent, Rent,
                                ' Power the controls gain Rent and Power, in that order.
                                If Chk_SelectParent.Items.Contains(line) Then
                                Else
                                    If line = Nothing Then
                                    Else

                                        Chk_SelectParent.Items.Add(line)
                                        Cbo_ParentName.Items.Add(line)
                                        lst.Add(line)
                                    End If
                                End If

                            Next
                            Try
                                ' Autocomplete is set after the loop so the source holds the full
                                ' deduplicated list, with entries matching the checklist text
                                ' exactly.
                                MySource.AddRange(lst.ToArray)
                                Cbo_ParentName.AutoCompleteCustomSource = MySource
                                Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try
                        End If
                        ' Selecting the prompt raises SelectedIndexChanged, which finds no
                        ' checklist item with the prompt text and so checks nothing.
                        Cbo_ParentName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' With alerts off, deleting the selected temporary sheet asks for no
                    ' confirmation. Only the sheet this method created is selected, so only it is
                    ' removed.
                    TmpSheet.Select()
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    ' A failure while reading the sheet only ends the progress bar and restores
                    ' the Excel settings; the method then continues to its final restore.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' Errors from sheet creation or a failed refresh end up here: the temporary sheet
                ' is deleted if it was made, and the error text is shown.
                EndProgressBar()
                If TmpSheet IsNot Nothing Then
                    Try
                        TmpSheet.Delete()
                    Catch e As Exception
                    End Try
                End If
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        ElseIf DB_Ledgers_Status = "Expense" Then
            ' Same steps as the All branch, but this query reads the $Parent column of
            ' LedgerUnderExpensesGroup. That gives one row per ledger, so the same parent often
            ' repeats, and the duplicate check below reduces it to distinct parents.
            Dim TmpSheet As Excel.Worksheet = Nothing
            Try
                Dim DB_ColumnName As String = Nothing
                Dim DB_ValueColumn As String = Nothing
                Dim DB_TableName As String = Nothing
                DB_ColumnName = "$Parent as [Parent]"
                DB_TableName = "LedgerUnderExpensesGroup"

                Dim QT As Excel.QueryTable
                Dim DB_cn As Object = Nothing
                Dim DB_rs As Object = Nothing
                Dim DB_rowcnt As Integer
                Try
                    If IntPtr.Size = 4 Then
                        ' 32 bit
                        DB_cn = CreateObject("ADODB.Connection")
                        DB_cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        '64 bit
                        DB_cn = CreateObject("ADODB.Connection")
                        DB_cn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                DB_rowcnt = 1
                Try
                    DB_rs = CreateObject("ADODB.Recordset")
                    DB_rs.CursorLocation = 3
                    If DB_PriGrp_Status = "True" Then
                        Dim DB_PriGrp_GetName As String = Nothing
                        DB_PriGrp_GetName = DB_PriGrp_Name
                        If DB_PriGrp_GetName = "All" Then
                            DB_rs.Open("Select " & DB_ColumnName & " From  " & DB_TableName & "" & "", DB_cn, 1, 3)
                        Else
                            DB_rs.Open("Select " & DB_ColumnName & " From  " & DB_TableName & " Where $_PrimaryGroup = '" & Replace(DB_PriGrp_GetName, "'", "''") & "'" & "", DB_cn, 1, 3)
                        End If
                    Else
                        DB_rs.Open("Select " & DB_ColumnName & " From  " & DB_TableName & "" & "", DB_cn, 1, 3)

                    End If
                    Try
                        HttpReplace()
                    Catch e As Exception
                    End Try
                Catch ex As Exception
                    DB_cn.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                TmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch e As Exception

                End Try
                ' The first column here holds parent names. It is relabelled "Name" below, but row
                ' 1 is skipped, so the label never reaches the lists.
                QT = TmpSheet.QueryTables.Add(Connection:=DB_rs, Destination:=TmpSheet.Range("A1"))
                cDs = New DataSet()
                Try
                    QT.Refresh()
                Catch
                    DB_cn.Close()
                    Throw
                End Try
                DB_cn.Close()
                DB_cn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    Dim iRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                                     Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    iRange.Select()
                    With Globals.ThisAddIn.Application.Selection
                        .Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End With

                    DB_ColumnName = "$Name as [Name]"

                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                    Dim iRange1 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                                 Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                    iRange1.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim Cash As String = Clipboard.GetText


                    Try

                        Cash = Cash.Replace("""", "").Trim

                        HttpReplace()
                    Catch ex As Exception

                    End Try

                    Try
                        If Cash = Nothing Then
                        Else
                            Dim Lines As String() = Cash.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            For Each line As String In Lines
                                ' Ledgers Rent and Electricity both under Office Expenses give two
                                ' Office Expenses lines, and only the first is added.
                                If Chk_SelectParent.Items.Contains(line) Then
                                Else
                                    If line = Nothing Then
                                    Else

                                        Chk_SelectParent.Items.Add(line)
                                        Cbo_ParentName.Items.Add(line)
                                        lst.Add(line)
                                    End If
                                End If

                            Next
                            Try
                                MySource.AddRange(lst.ToArray)
                                Cbo_ParentName.AutoCompleteCustomSource = MySource
                                Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource
                            Catch ex As Exception

                            End Try
                        End If
                        ' Resets the combo box to the prompt once the names are in, so no parent
                        ' starts out checked.
                        Cbo_ParentName.SelectedIndex = 0
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    TmpSheet.Select()
                    ' Removes the temporary sheet only on success; the outer Catch handles it when
                    ' the refresh fails.
                    Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                    EndProgressBar()
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                If TmpSheet IsNot Nothing Then
                    Try
                        TmpSheet.Delete()
                    Catch e As Exception
                    End Try
                End If
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If


        ' Runs after a completed or failed load and after an unrecognised DB_Ledgers_Status, so
        ' Excel gets updating and alerts back on those paths.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Same steps as LoadGroup but with one fixed query: group names containing Bank or Cash, with
    ''' no primary-group filter. The Load handler calls it when InOutFlow_StatementStatus is "True".
    ''' </summary>
    Private Sub Load_Parent()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Chk_SelectParent.Items.Clear()
        Cbo_ParentName.Items.Clear()

        ' The fields are cleared here too, so switching between loaders on a reopened form starts
        ' from empty lists.
        lst.Clear()
        MySource.Clear()
        Cbo_ParentName.Items.Add("--Please Select parent Name--")

        Dim TmpSheet As Excel.Worksheet = Nothing
        Try
            Dim DB_ColumnName As String = Nothing
            Dim DB_ValueColumn As String = Nothing
            Dim DB_TableName As String = Nothing
            DB_ColumnName = "$Name as [Name]"
            DB_TableName = "Groups"

            Dim QT As Excel.QueryTable
            Dim DB_cn As Object = Nothing
            Dim DB_rs As Object = Nothing
            Dim DB_rowcnt As Integer
            Try
                If IntPtr.Size = 4 Then
                    ' 32 bit
                    DB_cn = CreateObject("ADODB.Connection")
                    DB_cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    '64 bit
                    DB_cn = CreateObject("ADODB.Connection")
                    DB_cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            DB_rowcnt = 1
            Try
                DB_rs = CreateObject("ADODB.Recordset")
                DB_rs.CursorLocation = 3
                ' Contains matches anywhere in the name, so groups such as Bank Accounts and Petty
                ' Cash both pass. This query ignores DB_PriGrp_Status and DB_PriGrp_Name.
                DB_rs.Open("Select " & DB_ColumnName & " From  " & DB_TableName & " Where $Name Contains 'Bank' Or $Name Contains 'Cash'" & "", DB_cn, 1, 3)
                Try
                    HttpReplace()
                Catch e As Exception
                End Try
            Catch ex As Exception
                ' The recordset failed to open while the connection was open, so the connection is
                ' closed before the message and the early return.
                DB_cn.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            TmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
            Catch e As Exception

            End Try
            ' The query returns a single column, so the names land in column A, which is the
            ' column read below.
            QT = TmpSheet.QueryTables.Add(Connection:=DB_rs, Destination:=TmpSheet.Range("A1"))
            cDs = New DataSet()
            Try
                ' A failed refresh closes the connection and rethrows, so the outer Catch can
                ' delete the temporary sheet.
                QT.Refresh()
            Catch
                DB_cn.Close()
                Throw
            End Try
            DB_cn.Close()
            DB_cn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Dim iRange As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                                 Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                iRange.Select()
                With Globals.ThisAddIn.Application.Selection
                    .Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With

                DB_ColumnName = "$Name as [Name]"

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"

                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()

                Dim iRange1 As Excel.Range = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection,
                                                                                 Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown))
                iRange1.Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim Cash As String = Clipboard.GetText


                Try

                    ' Quotes are removed and the text is trimmed for the same reasons as in
                    ' LoadGroup, before the text is split into lines.
                    Cash = Cash.Replace("""", "").Trim

                    HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    If Cash = Nothing Then
                    Else
                        Dim Lines As String() = Cash.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                        For Each line As String In Lines
                            ' A group whose name contains both words is returned once by the
                            ' query; the check still keeps each name to a single entry.
                            If Chk_SelectParent.Items.Contains(line) Then
                            Else
                                If line = Nothing Then
                                Else

                                    Chk_SelectParent.Items.Add(line)
                                    Cbo_ParentName.Items.Add(line)
                                    lst.Add(line)
                                End If
                            End If

                        Next
                        Try
                            MySource.AddRange(lst.ToArray)
                            Cbo_ParentName.AutoCompleteCustomSource = MySource
                            Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource
                        Catch ex As Exception

                        End Try
                    End If
                    ' Leaves the prompt showing and triggers SelectedIndexChanged, which matches
                    ' no checklist item.
                    Cbo_ParentName.SelectedIndex = 0
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                TmpSheet.Select()
                ' The temporary sheet is deleted while alerts are off, so Excel shows no
                ' confirmation prompt.
                Globals.ThisAddIn.Application.ActiveWindow.SelectedSheets.Delete()
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            EndProgressBar()
        Catch ex As Exception
            ' A failed refresh or sheet error ends the progress bar, removes the temporary sheet
            ' if it exists, and shows the error text.
            EndProgressBar()
            If TmpSheet IsNot Nothing Then
                Try
                    TmpSheet.Delete()
                Catch e As Exception
                End Try
            End If
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


        ' Restores Excel settings on every path that did not already return early.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Closes the drop-down list on every key press, so while typing the user sees the
    ''' suggest-append autocomplete from MySource instead of the open item list.
    ''' </summary>
    Private Sub Cbo_ParentName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_ParentName.KeyDown
        Cbo_ParentName.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Checks and highlights the checklist item whose text equals the chosen combo entry. It never
    ''' unchecks, so picking several names one after another leaves them all checked, and choosing
    ''' the prompt matches nothing.
    ''' </summary>
    Private Sub Cbo_ParentName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_ParentName.SelectedIndexChanged
        Try
            ' If no item is selected, SelectedItem is Nothing; the resulting exception is
            ' swallowed by the Catch below.
            Dim SelectedParent As String = Cbo_ParentName.SelectedItem.ToString
            For i As Integer = 0 To Chk_SelectParent.Items.Count - 1
                If SelectedParent = Chk_SelectParent.Items(i).ToString Then
                    Chk_SelectParent.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectParent.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
End Class
