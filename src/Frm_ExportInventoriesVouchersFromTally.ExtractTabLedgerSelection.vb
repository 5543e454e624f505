' Lets the user pick which ledgers to extract. They can choose by primary group, by parent group,
' by exact ledger name or by a "containing" search, and the lists are filled from the Tally ODBC
' service on port 9000. Radio-button handlers show one selection panel and hide the others. They
' also write the shared status fields (DB_Ledgers_Status, DB_PriGrp_Status, DB_PriGrp_Name) before
' opening the parent-selection dialog. After that dialog, LoadValidLedgerGroup builds an OR query
' from DB_PriGrp_List. Del_EmpCol works on the active Excel sheet of the add-in.
Imports System.Windows.Forms
Imports System.Data.Odbc

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Friend WithEvents Rb_Ext_Revenue As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Removes every fully blank column of the active sheet, ending at the last used column. For
    ''' example, if UsedRange starts at column 3 and is 4 wide, columns 6 down to 1 are tested.
    ''' </summary>
    Private Sub Del_EmpCol()
        Try
            ' Walks right to left so that deleting a column never shifts a column that has not
            ' been tested yet; a left-to-right loop would skip the neighbour of each deleted
            ' column.
            For Col As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1 To 1 Step -1
                ' CountA of zero means the column holds no values or formulas at all.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Col)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Col).EntireColumn.Delete
                End If
            Next
            ' Puts the cursor back at A1 after the deletions. Any Excel error ends the loop
            ' silently.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim Quicktip As Frm_TCAAT_TipOftheDay
        Quicktip = New Frm_TCAAT_TipOftheDay
        Quicktip.ShowDialog()
    End Sub

    ''' <summary>
    ''' Checking the box turns on primary-group filtering and clears the three other selection
    ''' modes. Unchecking hides the list but leaves the radio buttons as they are.
    ''' </summary>
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Visible = True
                ' The list is reloaded on each check, so it follows the current All / Expense /
                ' Revenue choice.
                LoadPrimaryGroup()
                Rb_Group.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                ' The status is kept as the strings "True"/"False", not as a Boolean, for whoever
                ' reads DB_PriGrp_Status.
                DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Visible = False
                DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Wired to Click rather than CheckedChanged, so it runs when the user clicks, even on an
    ''' already selected button, and not when code changes Checked.
    ''' </summary>
    Private Sub Rb_Group_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Group.Click

        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            lst.Clear()

            ' Records which ledger family is active as "All", "Expense" or "Revenue". If none of
            ' the three is checked, the previous value stays.
            If Rb_All_Ledgers.Checked = True Then
                DB_Ledgers_Status = "All"

            ElseIf Rb_Exp_Ledgers.Checked = True Then
                DB_Ledgers_Status = "Expense"

            ElseIf Rb_Ext_Revenue.Checked = True Then
                DB_Ledgers_Status = "Revenue"
            End If

            If Chk_PrimaryGroup.Checked = True Then
                ' CStr of the selected item. When the placeholder row is selected, that
                ' placeholder text is what gets stored.
                DB_PriGrp_Name = CStr(Cb_PrimaryGroupList.SelectedItem)
            End If


            Dim FBNG As Frm_SelectLedgerBasedOnParent
            FBNG = New Frm_SelectLedgerBasedOnParent()
            ' Modal, so the status fields above must be set before this call for the dialog to see
            ' them.
            FBNG.ShowDialog()
            FBNG.Dispose()
            ' The ledger list is loaded unless the flag equals "Close", which skips the reload.
            If Close_LoadingBox <> "Close" Then LoadValidLedgerGroup()

            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
            EndProgressBar()
        End If
    End Sub

    Private Sub Rb_Ledger_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Ledger.Click
        If Rb_Ledger.Checked = True Then
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            ' Placeholder at index 0, so choosing a real ledger always changes the index and fires
            ' SelectedIndexChanged.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    Private Sub Rb_Containing_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Rb_Containing.Click
        If Rb_Containing.Checked = True Then
            Grp_Containing.Visible = True
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()
            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False
            ' Runs EmpRow when the containing-search panel opens; the search box and its results
            ' are cleared first.
            EmpRow()
        End If
    End Sub

    Private Sub Chk_GrpSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
        Else
            UnSelectAll(Chk_Grpledger)
        End If
    End Sub

    ''' <summary>
    ''' Clears only the parent-group ledger list; the autocomplete list and Cbo_LoadGroup keep their
    ''' items.
    ''' </summary>
    Private Sub Btn_Ext_Par_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Ext_Par_Clear.Click
        Try
            Chk_Grpledger.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        ' Closes the dropdown on every key press so that typing goes to the text box instead of
        ' the open list.
        Cbo_LedgerName.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Mirrors the combo choice into the checklist: each item whose text equals the chosen name is
    ''' checked and highlighted. Earlier checks are never cleared, so picking names one after
    ''' another builds up a multi-selection.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged

        Try
            ' SelectedItem can be Nothing here, and then ToString throws; the empty Catch absorbs
            ' that.
            Dim Str As String = Cbo_LedgerName.SelectedItem.ToString
            For i As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                If Str = Chk_SelectLedger.Items(i).ToString Then  ' Find the matching item
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If
            Next

        Catch ex As Exception

        End Try


    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        Else
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub

    Private Sub Btn_LoadLedger_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_LoadLedger.Click
        Try
            LoadContainsLedger()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Chk_Con_SelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        Else
            UnSelectAll(Chk_Containing)
        End If
    End Sub

    ''' <summary>
    ''' Fills the primary-group combo from Tally. The branch taken depends on the ledger-family
    ''' radio button: Groups for All, LedgerUnderExpensesGroup for Expense, and ListofAllLedgers
    ''' limited to the six income/expense/purchase/sales groups for Revenue. If none is checked,
    ''' only the two fixed entries remain.
    ''' </summary>
    Private Sub LoadPrimaryGroup()
        ' Excel screen updating and alerts are switched off while loading and turned back on at
        ' the end of this method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        Cb_PrimaryGroupList.Items.Clear()

        lst1.Clear()
        MySource1.Clear()
        ' Index 0 is the prompt and index 1 is "All". Because Items.Contains also checks these, a
        ' group with either text is not added twice.
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")


        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim ODBCconnection As New Odbc.OdbcConnection
                Dim ODBCdatatable As New DataTable
                Try
                    ' The process bitness picks the DSN: 4-byte pointers use the 32-bit Tally DSN
                    ' and 8-byte pointers the 64-bit one. If neither matches, the empty connection
                    ' from above is kept and Open fails into the outer Catch.
                    If IntPtr.Size = 4 Then
                        ODBCconnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        ODBCconnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim ODBCQuery = ""
                ' Only groups with some activity are returned: a non-zero opening balance,
                ' current-year balance, inflow or outflow.
                ODBCQuery = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                ODBCconnection.Open()
                Try
                    Dim ODBCdataadapter As New Odbc.OdbcDataAdapter(ODBCQuery, ODBCconnection)
                    ODBCdataadapter.Fill(ODBCdatatable)
                Finally
                    ' Closed in Finally, so a failed Fill still releases the connection before the
                    ' outer Catch swallows the error.
                    ODBCconnection.Close()
                End Try

                For Each dr As DataRow In ODBCdatatable.Rows
                    ' One row per group is returned with repeats, so the combo's own contents act
                    ' as the duplicate filter. For example, rows A, B, A add only A and B.
                    If Cb_PrimaryGroupList.Items.Contains(dr(0)) Then Continue For
                    ' Rows whose first value compares equal to Nothing are skipped.
                    If dr(0) = Nothing Then Continue For
                    Cb_PrimaryGroupList.Items.Add(dr(0))
                    lst1.Add(dr(0))
                Next

                Try
                    'adding items to the autocomplete list whose count is max.
                    MySource1.AddRange(lst1.ToArray)
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                ' Leaves the prompt selected, so no real group is chosen until the user picks one.
                Cb_PrimaryGroupList.SelectedIndex = 0

            Catch ex As Exception
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim ODBCconnection As New Odbc.OdbcConnection
                Dim ODBCdatatable As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        ODBCconnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        ODBCconnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim ODBCQuery = ""
                ' Same flow as the All branch, but read from the expense-ledger collection.
                ODBCQuery = "Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                ODBCconnection.Open()
                Try
                    Dim ODBCdataadapter As New Odbc.OdbcDataAdapter(ODBCQuery, ODBCconnection)
                    ODBCdataadapter.Fill(ODBCdatatable)
                Finally
                    ODBCconnection.Close()
                End Try

                For Each dr As DataRow In ODBCdatatable.Rows
                    If Cb_PrimaryGroupList.Items.Contains(dr(0)) Then Continue For
                    If dr(0) = Nothing Then Continue For
                    Cb_PrimaryGroupList.Items.Add(dr(0))
                    lst1.Add(dr(0))

                Next

                Try
                    'adding items to the autocomplete list whose count is max.
                    MySource1.AddRange(lst1.ToArray)
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf Rb_Ext_Revenue.Checked = True Then
            Try
                Dim ODBCconnection As New Odbc.OdbcConnection
                Dim ODBCdatatable As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        ODBCconnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        ODBCconnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim ODBCQuery = ""
                ' The group list is limited to the six profit-and-loss primary groups, and each
                ' one must also show activity.
                ODBCQuery = "Select $_PrimaryGroup From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                ODBCconnection.Open()
                Try
                    Dim ODBCdataadapter As New Odbc.OdbcDataAdapter(ODBCQuery, ODBCconnection)
                    ODBCdataadapter.Fill(ODBCdatatable)
                Finally
                    ODBCconnection.Close()
                End Try

                For Each dr As DataRow In ODBCdatatable.Rows
                    If Cb_PrimaryGroupList.Items.Contains(dr(0)) Then Continue For
                    If dr(0) = Nothing Then Continue For
                    Cb_PrimaryGroupList.Items.Add(dr(0))
                    lst1.Add(dr(0))

                Next

                Try
                    'adding items to the autocomplete list whose count is max.
                    MySource1.AddRange(lst1.ToArray)
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cb_PrimaryGroupList.SelectedIndex = 0
            Catch ex As Exception
            End Try
        End If

        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Fills the parent-group checklist with every ledger whose Parent is one of the names in
    ''' DB_PriGrp_List. The names are also collected into lst and the MySource autocomplete list.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Dim LedgerQuery As String = Nothing

        For i As Integer = 0 To DB_PriGrp_List.Count - 1
            Dim Parent As String = Nothing
            Parent = DB_PriGrp_List(i).ToString
            ' Each quote inside a name is doubled so the literal stays closed. For example, O'Neil
            ' becomes 'O''Neil'.
            LedgerQuery &= "$Parent = '" & Parent.Replace("'", "''") & "' Or "
        Next

        ' Removes the dangling " Or " after the last term. TrimEnd takes away trailing characters
        ' of each given kind in turn. For example, "$Parent = 'A' Or $Parent = 'B' Or " ends as
        ' "$Parent = 'A' Or $Parent = 'B'". The closing quote stops the trimming before it reaches
        ' the name.
        LedgerQuery = LedgerQuery.TrimEnd(" ")
        LedgerQuery = LedgerQuery.TrimEnd("r")
        LedgerQuery = LedgerQuery.TrimEnd("O")
        LedgerQuery = LedgerQuery.TrimEnd(" ")

        Try
            Dim ODBCconnection As New Odbc.OdbcConnection
            Dim ODBCdatatable As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    ODBCconnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBCconnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim ODBCQuery = ""
            ' The WHERE clause is just the OR chain, so the query asks for ledgers under any of
            ' the chosen parents.
            ODBCQuery = "Select $Name as [Name] from ListofAllLedgers Where " & LedgerQuery & ""
            ODBCconnection.Open()
            Try
                Dim ODBCdataadapter As New Odbc.OdbcDataAdapter(ODBCQuery, ODBCconnection)
                ODBCdataadapter.Fill(ODBCdatatable)
            Finally
                ODBCconnection.Close()
            End Try

            For Each dr As DataRow In ODBCdatatable.Rows
                ' Duplicate names are dropped by checking the checklist before each add.
                If Chk_Grpledger.Items.Contains(dr(0)) Then Continue For
                If dr(0) = Nothing Then Continue For
                Chk_Grpledger.Items.Add(dr(0))
                lst.Add(dr(0))
            Next


            Try
                'adding items to the autocomplete list whose count is max.
                MySource.AddRange(lst.ToArray)
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try

        EndProgressBar()
    End Sub

End Class
