' Shows a dialog in the Excel add-in where the user picks parent group names. Loading queries an
' ODBC data source through ADO for the Parent column of ledgers. The rows land on a temporary
' worksheet through a query table and are read back through the clipboard. Distinct, non-empty
' names then fill a checked list, a combo box and the combo's autocomplete list. Shared flags read
' at load decide which query runs, and OK writes the checked names to the shared DB_PriGrp_List
' while Cancel empties it. Loading turns off Excel screen updating and alerts, and both the
' loaders and the form's Load handler turn them back on.
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Imaging
Public Class Frm_SelectLedgerBasedOnParent_EM
    ''' <summary>
    ''' Names added to the lists during one load, in the order first seen. They are copied into
    ''' MySource after the fill loop, and the list is cleared at the start of each load so a reload
    ''' does not duplicate entries.
    ''' </summary>
    Dim lst As New List(Of String)
    ''' <summary>
    ''' Autocomplete source for Cbo_ParentName. It is cleared with lst at the start of each load and
    ''' then filled from it in one AddRange call.
    ''' </summary>
    Dim MySource As New AutoCompleteStringCollection()

    ''' <summary>
    ''' Chooses the loader from a shared string flag. Only the exact text "True" runs Load_Parent,
    ''' and any other value runs LoadGroup.
    ''' </summary>
    Private Sub Frm_SelectLedgerBasedOnParent_EM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If InOutFlow_StatementStatus = "True" Then
            Load_Parent()
        Else
            LoadGroup()
        End If
        ' Both loaders can return early, so screen updating and alerts are turned back on here.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Cancel ends the progress display and empties DB_PriGrp_List, so code reading the list after
    ''' the dialog closes finds no selected names.
    ''' </summary>
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Close_LoadingBox = "Close"
        EndProgressBar()
        DB_PriGrp_List.Clear()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds DB_PriGrp_List from scratch with the text of each checked item. CheckedItems lists
    ''' them in list order, not in the order they were ticked: with items X, Y, Z and first Z then X
    ''' ticked, the list becomes X, Z.
    ''' </summary>
    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click
        Try

            DB_PriGrp_List.Clear()
            For i = 0 To Chk_SelectParent.CheckedItems.Count - 1
                DB_PriGrp_List.Add(Chk_SelectParent.CheckedItems(i).ToString)
            Next
            Me.Close()
        Catch ex As Exception
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Applies the Select All box to every item of the check list through the SelectAll and
    ''' UnSelectAll helpers. The ElseIf covers exactly the unchecked state.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectParent)
        ElseIf (Chk_SelectAll.Checked = False) Then
            UnSelectAll(Chk_SelectParent)
        End If
    End Sub

    ''' <summary>
    ''' Fills the lists with parent names for the ledger set named by DB_Ledgers_Status. "All" and
    ''' "Revenue" read ListofAllLedgers, and "Expense" reads LedgerUnderExpensesGroup. For any other
    ''' value no query runs and the combo holds only the placeholder. Each branch repeats the same
    ''' connect, query, sheet import, clipboard read and fill steps, so a change to one usually
    ''' needs the same change in the other two and in Load_Parent.
    ''' </summary>
    Private Sub LoadGroup()
        ' Turned off for the whole load so the temporary sheet and selection changes are not drawn
        ' and the sheet delete raises no prompt. Both are restored at the end of this method and
        ' again in the form's Load handler.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        ' Clearing both lists and both name stores first stops a repeated load from appending to
        ' the last one. The placeholder then sits at index 0 of the combo only, never in the check
        ' list.
        Chk_SelectParent.Items.Clear()

        Cbo_ParentName.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_ParentName.Items.Add("--Please Select parent Name--")

        If DB_Ledgers_Status = "All" Then
            Try
                Dim Query As String = Nothing
                Dim Query1 As String = Nothing
                Dim Table As String = Nothing
                ' Only the Parent column is fetched, so the lists show parent group names, not
                ' ledger names. A parent shared by many ledgers comes back once per ledger and is
                ' made unique in the fill loop.
                Query = "$Parent as [Parent]"
                Table = "ListofAllLedgers"
                'Open Connection of Tally
                Dim tallyConnection = Nothing
                Dim rsData = Nothing
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN has to
                    ' match the bitness of the process hosting the add-in, because an ODBC driver
                    ' loads into that process.
                    If (IntPtr.Size = 4) Then
                        tallyConnection = CreateObject("ADODB.Connection")
                        'For 32 bit Tally 
                        tallyConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then
                        tallyConnection = CreateObject("ADODB.Connection")
                        'For 64 Bit Tally 
                        tallyConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim ii As Integer = 1
                Try
                    rsData = CreateObject("ADODB.Recordset")
                    rsData.CursorLocation = 3

                    ' A primary-group filter applies only when DB_PriGrp_Status is "True" and
                    ' DB_PriGrp_Name is not "All". Otherwise every row of the table is read.
                    If DB_PriGrp_Status = "True" Then
                        Dim PRIGRP$ = Nothing
                        PRIGRP = DB_PriGrp_Name
                        If PRIGRP = "All" Then
                            rsData.Open("Select " & Query & " From  " & Table & "".ToString, tallyConnection, 1, 3)
                        Else
                            ' Each single quote in the group name is doubled so the name stays
                            ' inside the quoted literal: a name A'B is sent as 'A''B'.
                            rsData.Open("Select " & Query & " From  " & Table & " Where $_PrimaryGroup = '" & Replace(PRIGRP, "'", "''") & "'", tallyConnection, 1, 3)
                        End If
                    Else
                        rsData.Open("Select " & Query & " From  " & Table & "".ToString, tallyConnection, 1, 3)
                    End If
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    tallyConnection.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try

                    HttpReplace()

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim tmpSheet As Object = Nothing
                Try
                    ' Sheets.Add makes the new sheet the active one. That is why ActiveSheet below
                    ' and the selection steps further on all act on tmpSheet.
                    tmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        ' A failed rename is ignored, and the delete below uses the sheet added
                        ' here.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                    Catch ex As Exception
                    End Try
                    ' When Refresh runs, the query table writes the recordset to tmpSheet starting
                    ' at A1: a header row from the field names, then one row per record.
                    Dim queryTable1 As QueryTable = tmpSheet.QueryTables.Add(Connection:=rsData, Destination:=tmpSheet.Range("A1"))
                    CDs = New DataSet
                    queryTable1.Refresh()
                Catch ex As Exception
                    If tmpSheet IsNot Nothing Then tmpSheet.Delete()
                    tallyConnection.Close()
                    Throw
                End Try

                ' The data now sits on the sheet, so nothing after this point uses the connection.
                tallyConnection.Close()
                tallyConnection = Nothing


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    ' These steps work through the active sheet and Selection, so they depend on
                    ' tmpSheet still being active after the refresh.
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim xlEndRange As Object = xlSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    xlEndRange.Select()
                    ' Strips any $ from the header cells, from A1 to the last filled cell on its
                    ' right. A1 is overwritten with Name just after in any case.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    Query = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    ' Selecting from A2 down to the end of the filled block takes the data rows
                    ' without the header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Dim xlSheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim xlEndRange1 As Object = xlSheet1.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                    xlEndRange1.Select()
                    ' Copy puts the selected cells on the system clipboard, replacing what it
                    ' held. GetText returns them as text with one line per cell.
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim value As String = Clipboard.GetText

                    Try
                        ' Double quotes are removed everywhere, and Trim drops the trailing line
                        ' break so the split does not end on an empty entry. For example, X, line
                        ' break, Y, line break becomes X, line break, Y and splits into X and Y.
                        value = value.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try
                        ' In Visual Basic a string compared with Nothing is equal to it when
                        ' empty. An empty copy therefore adds nothing, and only the placeholder
                        ' gets selected.
                        If value = Nothing Then
                        Else
                            For Each rep As String In value.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                                ' Each name is added once only. Names already in the check list,
                                ' empty lines and any line containing the text Primary (ordinal,
                                ' case-sensitive) are skipped, so rows X, Y, X and an empty line
                                ' give X and Y.
                                If Chk_SelectParent.Items.Contains(rep) Then
                                Else
                                    If rep = Nothing Then

                                    Else
                                        If rep.Contains("Primary") Then
                                        Else
                                            Chk_SelectParent.Items.Add(rep)
                                            Cbo_ParentName.Items.Add(rep)
                                            lst.Add(rep)
                                        End If
                                    End If
                                End If
                            Next

                            Try
                                ' The autocomplete list gets only the names from this load, since
                                ' lst and MySource were cleared at the start.
                                MySource.AddRange(lst.ToArray())
                                Me.Cbo_ParentName.AutoCompleteCustomSource = MySource
                                Me.Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Me.Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource

                            Catch ex As Exception
                            End Try

                        End If

                        ' Selecting the placeholder raises SelectedIndexChanged. Its handler finds
                        ' no matching check-list item, so nothing is checked after loading.
                        Cbo_ParentName.SelectedIndex = 0
                    Catch ex As Exception
                    End Try

                    ' The temporary sheet added above is selected and deleted. With DisplayAlerts
                    ' off, Excel does not ask for confirmation.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    tmpSheet.Select()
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
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        ElseIf DB_Ledgers_Status = "Expense" Then
            ' Same steps as the All branch, reading LedgerUnderExpensesGroup instead. The same
            ' primary-group filter rules apply.
            Try
                Dim Query As String = Nothing
                Dim Query1 As String = Nothing
                Dim Table As String = Nothing
                Query = "$Parent as [Parent]"
                Table = "LedgerUnderExpensesGroup"
                'Open Connection of Tally
                Dim tallyConnection = Nothing
                Dim rsData = Nothing
                Try
                    If (IntPtr.Size = 4) Then
                        tallyConnection = CreateObject("ADODB.Connection")
                        'For 32 bit Tally 
                        tallyConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then
                        tallyConnection = CreateObject("ADODB.Connection")
                        'For 64 Bit Tally 
                        tallyConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                ' From here on the branch matches the All branch step for step, so both need the
                ' same edits.
                Dim ii As Integer = 1
                Try
                    rsData = CreateObject("ADODB.Recordset")
                    rsData.CursorLocation = 3

                    If DB_PriGrp_Status = "True" Then
                        Dim PRIGRP$ = Nothing
                        PRIGRP = DB_PriGrp_Name
                        If PRIGRP = "All" Then
                            rsData.Open("Select " & Query & " From  " & Table & "".ToString, tallyConnection, 1, 3)
                        Else
                            ' The group name is quote-doubled here too, so a name with an
                            ' apostrophe does not end the literal early.
                            rsData.Open("Select " & Query & " From  " & Table & " Where $_PrimaryGroup = '" & Replace(PRIGRP, "'", "''") & "'", tallyConnection, 1, 3)
                        End If
                    Else
                        rsData.Open("Select " & Query & " From  " & Table & "".ToString, tallyConnection, 1, 3)
                    End If
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    tallyConnection.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try

                    HttpReplace()

                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim tmpSheet As Object = Nothing
                Try
                    ' As in the All branch, the new sheet becomes active, so the rename and the
                    ' later selection steps act on it.
                    tmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                    Catch ex As Exception
                    End Try
                    Dim queryTable1 As QueryTable = tmpSheet.QueryTables.Add(Connection:=rsData, Destination:=tmpSheet.Range("A1"))
                    CDs = New DataSet
                    queryTable1.Refresh()
                Catch ex As Exception
                    ' On failure this sheet is removed and the exception goes to the outer Catch
                    ' of this branch, which shows its message.
                    If tmpSheet IsNot Nothing Then tmpSheet.Delete()
                    tallyConnection.Close()
                    Throw
                End Try

                tallyConnection.Close()
                tallyConnection = Nothing


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim xlEndRange As Object = xlSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    xlEndRange.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    Query = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Dim xlSheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim xlEndRange1 As Object = xlSheet1.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                    xlEndRange1.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim value As String = Clipboard.GetText

                    Try
                        value = value.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try
                        If value = Nothing Then
                        Else
                            ' Blank lines, duplicates and lines containing Primary are skipped
                            ' here as in the All branch.
                            For Each rep As String In value.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                                If Chk_SelectParent.Items.Contains(rep) Then
                                Else
                                    If rep = Nothing Then

                                    Else
                                        If rep.Contains("Primary") Then
                                        Else
                                            Chk_SelectParent.Items.Add(rep)
                                            Cbo_ParentName.Items.Add(rep)
                                            lst.Add(rep)
                                        End If
                                    End If
                                End If
                            Next

                            Try
                                ' MySource receives only the names collected in this load.
                                MySource.AddRange(lst.ToArray())
                                Me.Cbo_ParentName.AutoCompleteCustomSource = MySource
                                Me.Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Me.Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource

                            Catch ex As Exception
                            End Try

                        End If
                        Cbo_ParentName.SelectedIndex = 0
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    tmpSheet.Select()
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
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

        ElseIf DB_Ledgers_Status = "Revenue" Then
            ' Reads ListofAllLedgers like the All branch. Without a specific primary group, it
            ' keeps only ledgers whose primary group is one of the six named in the query.
            Try
                Dim Query As String = Nothing
                Dim Query1 As String = Nothing
                Dim Table As String = Nothing
                Query = "$Parent as [Parent]"
                Table = "ListofAllLedgers"
                'Open Connection of Tally
                Dim tallyConnection = Nothing
                Dim rsData = Nothing
                Try
                    If (IntPtr.Size = 4) Then
                        tallyConnection = CreateObject("ADODB.Connection")
                        'For 32 bit Tally 
                        tallyConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf (IntPtr.Size = 8) Then
                        tallyConnection = CreateObject("ADODB.Connection")
                        'For 64 Bit Tally 
                        tallyConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim ii As Integer = 1
                Try
                    rsData = CreateObject("ADODB.Recordset")
                    rsData.CursorLocation = 3

                    If DB_PriGrp_Status = "True" Then
                        Dim PRIGRP$ = Nothing
                        PRIGRP = DB_PriGrp_Name
                        If PRIGRP = "All" Then
                            ' This query and the one in the Else below are the same. A
                            ' DB_PriGrp_Name of "All" therefore gives the same rows as having no
                            ' primary-group filter at all.
                            rsData.Open("Select " & Query & " From  " & Table & " Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')".ToString, tallyConnection, 1, 3)
                        Else
                            ' A specific group name replaces the six-group filter entirely, so any
                            ' group can be chosen here, not only those six.
                            rsData.Open("Select " & Query & " From  " & Table & " Where $_PrimaryGroup = '" & Replace(PRIGRP, "'", "''") & "'", tallyConnection, 1, 3)
                        End If
                    Else
                        rsData.Open("Select " & Query & " From  " & Table & " Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')".ToString, tallyConnection, 1, 3)
                    End If
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    tallyConnection.Close()
                    EndProgressBar()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Dim tmpSheet As Object = Nothing
                Try
                    tmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                    Catch ex As Exception
                    End Try
                    Dim queryTable1 As QueryTable = tmpSheet.QueryTables.Add(Connection:=rsData, Destination:=tmpSheet.Range("A1"))
                    CDs = New DataSet
                    queryTable1.Refresh()
                Catch ex As Exception
                    ' Failure handling matches the other branches: the sheet is removed, the
                    ' connection closed, and the exception rethrown to the message below.
                    If tmpSheet IsNot Nothing Then tmpSheet.Delete()
                    tallyConnection.Close()
                    Throw
                End Try

                tallyConnection.Close()
                tallyConnection = Nothing


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim xlEndRange As Object = xlSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                    xlEndRange.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                            SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                            ReplaceFormat:=False)
                    Query = "$Name as [Name]"
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                    Dim xlSheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim xlEndRange1 As Object = xlSheet1.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                    xlEndRange1.Select()
                    Globals.ThisAddIn.Application.Selection.Copy()
                    Dim value As String = Clipboard.GetText

                    Try
                        value = value.Replace(Chr(34), "").Trim
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                    Try
                        If value = Nothing Then
                        Else
                            ' Clipboard lines pass the same filters, so the lists end up in
                            ' first-seen order of the sheet rows.
                            For Each rep As String In value.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

                                If Chk_SelectParent.Items.Contains(rep) Then
                                Else
                                    If rep = Nothing Then

                                    Else
                                        If rep.Contains("Primary") Then
                                        Else
                                            Chk_SelectParent.Items.Add(rep)
                                            Cbo_ParentName.Items.Add(rep)
                                            lst.Add(rep)
                                        End If
                                    End If
                                End If
                            Next

                            Try
                                MySource.AddRange(lst.ToArray())
                                Me.Cbo_ParentName.AutoCompleteCustomSource = MySource
                                Me.Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                                Me.Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource

                            Catch ex As Exception
                            End Try

                        End If

                        Cbo_ParentName.SelectedIndex = 0
                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    tmpSheet.Select()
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
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try


        End If
        ' Restores the Excel settings on every path that reaches the end, including a
        ' DB_Ledgers_Status that matched no branch.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Loads parent names only for ledgers whose name contains Bank or Cash, ignoring
    ''' DB_Ledgers_Status and the primary-group flags. Otherwise it follows the same connect,
    ''' import, clipboard and fill steps as each LoadGroup branch.
    ''' </summary>
    Private Sub Load_Parent()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Chk_SelectParent.Items.Clear()

        Cbo_ParentName.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_ParentName.Items.Add("--Please Select parent Name--")
        Try
            Dim Query As String = Nothing
            Dim Query1 As String = Nothing
            Dim Table As String = Nothing
            Query = "$Parent as [Parent]"
            Table = "ListofAllLedgers"
            'Open Connection of Tally
            Dim tallyConnection = Nothing
            Dim rsData = Nothing
            Try
                If (IntPtr.Size = 4) Then
                    tallyConnection = CreateObject("ADODB.Connection")
                    'For 32 bit Tally 
                    tallyConnection.Open("DSN=TallyODBC_9000;")
                ElseIf (IntPtr.Size = 8) Then
                    tallyConnection = CreateObject("ADODB.Connection")
                    'For 64 Bit Tally 
                    tallyConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Dim ii As Integer = 1
            Try
                rsData = CreateObject("ADODB.Recordset")
                rsData.CursorLocation = 3

                ' Contains matches anywhere in $Name. For example, a ledger named Petty Cash Box
                ' is included and its parent is listed.
                rsData.Open("Select " & Query & " From  " & Table & " Where $Name Contains 'Bank' Or $Name Contains 'Cash'", tallyConnection, 1, 3)


                Try
                    HttpReplace()
                Catch ex As Exception
                End Try

            Catch ex As Exception
                ' A failed query is reported like a failed connection, after closing the
                ' connection opened above.
                tallyConnection.Close()
                EndProgressBar()
                MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim tmpSheet As Object = Nothing
            Try
                ' The added sheet becomes active and is the one deleted once the names are read.
                tmpSheet = Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Groups"
                Catch ex As Exception
                End Try
                Dim queryTable1 As QueryTable = tmpSheet.QueryTables.Add(Connection:=rsData, Destination:=tmpSheet.Range("A1"))
                CDs = New DataSet
                queryTable1.Refresh()
            Catch ex As Exception
                ' The sheet added above is removed on failure, and the rethrow reaches the outer
                ' Catch, which shows the message.
                If tmpSheet IsNot Nothing Then tmpSheet.Delete()
                tallyConnection.Close()
                Throw
            End Try

            tallyConnection.Close()
            tallyConnection = Nothing


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim xlSheet As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim xlEndRange As Object = xlSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))
                xlEndRange.Select()
                ' Removes $ from the header cells before A1 is renamed, as in LoadGroup.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                        SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)
                Query = "$Name as [Name]"
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select
                Dim xlSheet1 As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim xlEndRange1 As Object = xlSheet1.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown))
                xlEndRange1.Select()
                Globals.ThisAddIn.Application.Selection.Copy()
                Dim value As String = Clipboard.GetText

                Try
                    value = value.Replace(Chr(34), "").Trim
                    HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    If value = Nothing Then
                    Else
                        ' As in LoadGroup, duplicates, empty lines and names containing Primary
                        ' are left out.
                        For Each rep As String In value.Split(New String() {Environment.NewLine}, StringSplitOptions.None)
                            If Chk_SelectParent.Items.Contains(rep) Then
                            Else
                                If rep = Nothing Then

                                Else
                                    If rep.Contains("Primary") Then
                                    Else
                                        Chk_SelectParent.Items.Add(rep)
                                        Cbo_ParentName.Items.Add(rep)
                                        lst.Add(rep)
                                    End If
                                End If
                            End If
                        Next

                        Try
                            MySource.AddRange(lst.ToArray())
                            Me.Cbo_ParentName.AutoCompleteCustomSource = MySource
                            Me.Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                            Me.Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource

                        Catch ex As Exception
                        End Try

                    End If

                    ' Selecting the placeholder here leaves every item unchecked after loading.
                    Cbo_ParentName.SelectedIndex = 0
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.DisplayAlerts = False
                tmpSheet.Select()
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
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try


        ' Restores the Excel settings turned off at the top. The form's Load handler sets them
        ' again after this returns.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Each key press closes the drop-down list, so while typing only the SuggestAppend
    ''' autocomplete set up by the loaders offers names.
    ''' </summary>
    Private Sub Cbo_ParentName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_ParentName.KeyDown
        Me.Cbo_ParentName.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Checks and highlights the check-list item whose text equals the chosen combo entry. Other
    ''' items keep their state, so choosing several names one after another checks all of them.
    ''' Choosing the placeholder matches nothing.
    ''' </summary>
    Private Sub Cbo_ParentName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_ParentName.SelectedIndexChanged
        Try
            ' When no item is selected, SelectedItem is Nothing and ToString throws. The empty
            ' Catch then leaves the check list unchanged.
            Dim name As String = Cbo_ParentName.SelectedItem.ToString()

            ' The loop goes on after a match, but the fill rules add each name once, so at most
            ' one item matches.
            For i = 0 To Chk_SelectParent.Items.Count - 1
                If name = Chk_SelectParent.Items(i).ToString Then
                    Chk_SelectParent.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectParent.SetSelected(i, True)
                Else
                    Continue For

                End If
            Next

        Catch ex As Exception
        End Try
    End Sub
End Class
