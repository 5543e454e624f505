' Lets the user pick payroll ledgers from an ODBC accounting data source in three modes: by parent
' group, by exact name, or by name containing text. An optional primary-group filter can come
' first. Each load method chooses a 32-bit or 64-bit DSN from IntPtr.Size, fills a DataTable from
' a query, then copies distinct non-empty names into list controls and into shared lists that back
' the autocomplete. lst and MySource are shared by the group and exact-name loaders, and lst1 and
' MySource1 by the primary-group loader. Each loader clears its own lists before refilling them.
Imports System.Data.Odbc
Imports WINCER_GRD

Imports System.Data.SqlClient

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

    'Primary Group
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            ' Checking the box reloads the primary groups and clears all three mode buttons, so
            ' the user must pick a mode again to reload ledgers under the new filter.
            ' DB_PriGrp_Status keeps the choice as the text "True" or "False".
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Visible = True
                LoadPrimaryGroup()
                Rb_Group.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Visible = False
                DB_PriGrp_Status = "False"

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This runs on Click, not on CheckedChanged, so clicking an already checked button reloads the
    ''' group list again.
    ''' </summary>
    Private Sub Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group.Click
        If Rb_Group.Checked = True Then
            Grp_Grouped.Visible = True
            Cbo_LoadGroup.Items.Clear()
            Chk_Grpledger.Items.Clear()
            lst.Clear()


            ' If neither ledger-scope button is checked, DB_Ledgers_Status keeps its previous
            ' value.
            If Rb_All_Ledgers.Checked = True Then
                DB_Ledgers_Status = "All"
            ElseIf Rb_Exp_Ledgers.Checked = True Then
                DB_Ledgers_Status = "Expense"
            End If

            If Chk_PrimaryGroup.Checked = True Then
                DB_PriGrp_Name = Convert.ToString(Cb_PrimaryGroupList.SelectedItem)
            End If

            ' The dialog is modal, so the code below runs only after it closes.
            ' LoadValidLedgerGroup then builds its filter from DB_PriGrp_List as it stands at that
            ' point.
            Dim ChkParent As New Frm_SelectLedgerBasedOnParent
            ChkParent.ShowDialog()
            ChkParent.Dispose()

            ' When Close_LoadingBox is "Close", the ledger list is left empty.
            If Close_LoadingBox = "Close" Then

            Else
                LoadValidLedgerGroup()
            End If

            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
            ' EndProgressBar is called even when the dialog was closed and no load ran.
            EndProgressBar()
        End If
    End Sub

    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.Click
        If Rb_Ledger.Checked = True Then
            ' Index 0 of Cbo_LedgerName is a placeholder, so combo index i+1 matches checklist
            ' index i after LoadValidLedger fills both.
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.Click
        If Rb_Containing.Checked = True Then
            Grp_Containing.Visible = True
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()
            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False
            ' The text box and results list are reset here. Matching happens later, when
            ' Btn_LoadLedger is clicked.
            EmpRow()

        End If
    End Sub

    'Select Ledger Group
    Private Sub Cbo_LoadGroup_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup.SelectedIndexChanged
        Try
            ' Any exception from the reload is swallowed, so a failed load leaves the lists as
            ' they were when it failed, with no message.
            LoadValidLedgerGroup()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_Ext_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Ext_Par_Clear.Click
        Try
            ' Only the grouped checklist is emptied. lst and MySource keep their entries until the
            ' next load.
            Chk_Grpledger.Items.Clear()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked = True Then
            SelectAll(Chk_Grpledger)
        Else
            UnSelectAll(Chk_Grpledger)
        End If
    End Sub

    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        Try

            LoadContainsLedger()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        Else
            UnSelectAll(Chk_Containing)
        End If
    End Sub

    Private Sub Cbo_LedgerName_KeyDown(sender As System.Object, e As KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        ' Any key press closes the drop-down list while the user types into the combo.
        Cbo_LedgerName.DroppedDown = False
    End Sub

    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            ' If nothing is selected, SelectedItem is Nothing and ToString throws, and the empty
            ' Catch ignores it. The placeholder text matches no checklist entry, so choosing it
            ' checks nothing.
            Dim cbo_val As String = Cbo_LedgerName.SelectedItem.ToString

            ' Every entry whose text equals the chosen name is checked and selected. Earlier
            ' checks are kept, so picking names one after another builds up a selection.
            For i As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                If cbo_val = Chk_SelectLedger.Items(i).ToString Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        Else
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub

    Private Sub LoadPrimaryGroup()
        ' The host application's screen updating and alerts are turned off for the load. This
        ' method does not turn them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        STartProgressBar()

        Cb_PrimaryGroupList.Items.Clear()

        ' lst1 and MySource1 are cleared first. Otherwise autocomplete entries would pile up
        ' across reloads.
        lst1.Clear()
        MySource1.Clear()

        ' The placeholder sits at index 0 and "All" at index 1. LoadValidLedger treats "All" as no
        ' group restriction. If neither scope button is checked, these two are the only items.
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")

        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim Ledconn As New Odbc.OdbcConnection
                Dim LedTbl As New DataTable

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness
                    ' uses its own DSN.
                    If IntPtr.Size = 4 Then
                        Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try

                Dim sqlComm As String = ""

                ' Only groups with a non-zero opening balance, balance for the year, cash inflow
                ' or cash outflow are listed.
                sqlComm = "Select $Name as [Name] from Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

                ' Open runs outside the Try/Finally below, so a failed open goes straight to the
                ' outer Catch and its message box. Once the connection is open, the Finally always
                ' closes it.
                Ledconn.Open()
                Try
                    Dim adp As New Odbc.OdbcDataAdapter(sqlComm, Ledconn)
                    adp.Fill(LedTbl)
                Finally
                    Ledconn.Close()
                End Try

                For Each dr As DataRow In LedTbl.Rows

                    ' The Contains check drops duplicate names and also skips a row equal to the
                    ' fixed "All" item. A name already present is not checked against Nothing.
                    If Cb_PrimaryGroupList.Items.Contains(dr.Item(0)) Then

                    Else
                        If dr.Item(0) = Nothing Then
                            Continue For
                        End If

                        Cb_PrimaryGroupList.Items.Add(dr.Item(0))

                        lst1.Add(dr.Item(0))


                    End If

                Next

                Try
                    ' The autocomplete source holds only the queried names, not the placeholder or
                    ' "All".
                    MySource1.AddRange(lst1.ToArray)
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                Cb_PrimaryGroupList.SelectedIndex = 0

            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim Ledconn As New Odbc.OdbcConnection
                Dim LedTbl As New DataTable

                Try
                    If IntPtr.Size = 4 Then
                        Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try

                Dim sqlComm As String = ""


                ' In the expense scope, the list is built from the primary group of each active
                ' ledger under expense groups, so one group name comes back once per ledger and
                ' the Contains check below collapses the repeats.
                sqlComm = "Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

                Ledconn.Open()
                Try
                    Dim adp As New Odbc.OdbcDataAdapter(sqlComm, Ledconn)
                    adp.Fill(LedTbl)
                Finally
                    Ledconn.Close()
                End Try

                For Each dr As DataRow In LedTbl.Rows

                    If Cb_PrimaryGroupList.Items.Contains(dr.Item(0)) Then

                    Else
                        If dr.Item(0) = Nothing Then
                            Continue For
                        End If

                        Cb_PrimaryGroupList.Items.Add(dr.Item(0))

                        lst1.Add(dr.Item(0))


                    End If

                Next

                Try
                    MySource1.AddRange(lst1.ToArray)
                    Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource1
                    Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                Cb_PrimaryGroupList.SelectedIndex = 0

            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If


        EndProgressBar()


    End Sub

    Private Sub LoadValidLedgerGroup()
        ' An empty DB_PriGrp_List ends the progress bar without starting it and leaves every list
        ' as it was.
        If DB_PriGrp_List.Count = 0 Then
            EndProgressBar()
            Exit Sub
        Else
            STartProgressBar()
        End If

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Cbo_LedgerName and Cbo_LoadGroup are cleared but not refilled here. Only Chk_Grpledger
        ' receives the results.
        Cbo_LedgerName.Items.Clear()
        Chk_Grpledger.Items.Clear()
        Cbo_LoadGroup.Items.Clear()
        lst.Clear()
        MySource.Clear()

        'Sql Query


        Dim LedQuery As String = Nothing

        ' This builds one OR clause per group, doubling single quotes so a name like O'Neil
        ' becomes 'O''Neil'. For groups A and B the string is "$Parent = 'A' Or $Parent = 'B' Or
        ' ".
        For i As Integer = 0 To DB_PriGrp_List.Count - 1


            Dim GrpList As String = Nothing

            GrpList = DB_PriGrp_List(i).ToString

            LedQuery = LedQuery & "$Parent = " & "'" & GrpList.Replace("'", "''") & "'" & " Or "

        Next

        ' These four trims peel the trailing " Or " in order: the space, the r, the O, then the
        ' space. For the A and B example this leaves "$Parent = 'A' Or $Parent = 'B'".
        LedQuery = LedQuery.TrimEnd(" ")
        LedQuery = LedQuery.TrimEnd("r")
        LedQuery = LedQuery.TrimEnd("O")
        LedQuery = LedQuery.TrimEnd(" ")

        Try
            Dim Ledconn As New Odbc.OdbcConnection
            Dim LedTbl As New DataTable

            Try
                If IntPtr.Size = 4 Then
                    Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sqlComm As String = ""

            ' Unlike the other queries, this one has no balance or cash-flow condition, so every
            ' ledger under the chosen parents is returned.
            sqlComm = "Select $Name as [Name] from ListofAllLedgers Where " & LedQuery & ""


            Ledconn.Open()
            Try
                Dim adp As New Odbc.OdbcDataAdapter(sqlComm, Ledconn)
                adp.Fill(LedTbl)
            Finally
                Ledconn.Close()
            End Try

            For Each dr As DataRow In LedTbl.Rows

                ' Duplicate names are added once, both to the checklist and to lst.
                If Chk_Grpledger.Items.Contains(dr.Item(0)) Then

                Else
                    If dr.Item(0) = Nothing Then
                        Continue For
                    End If

                    Chk_Grpledger.Items.Add(dr.Item(0))
                    lst.Add(dr.Item(0))

                End If

            Next

            Try
                ' MySource is refilled here, but no control's autocomplete source is set in this
                ' method.
                MySource.AddRange(lst.ToArray)
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        EndProgressBar()

    End Sub

    Public Sub LoadValidLedger()
        ' This method fills Chk_SelectLedger and Cbo_LedgerName in parallel. The scope button
        ' picks the table and the primary-group choice picks the filter.
        STartProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()

        ' lst and MySource are shared with LoadValidLedgerGroup. Clearing them here drops whatever
        ' the grouped mode loaded.
        lst.Clear()
        MySource.Clear()

        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim Ledconn As New Odbc.OdbcConnection
                Dim LedTbl As New DataTable

                Try
                    If IntPtr.Size = 4 Then
                        Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try

                Dim sqlComm As String = ""

                ' With the primary-group box unchecked, or "All" selected, ledgers are filtered by
                ' activity. A specific group instead filters on $_PrimaryGroup alone, so inactive
                ' ledgers in that group are listed too.
                If Chk_PrimaryGroup.Checked = True Then

                    Dim GrpList As String = Nothing

                    GrpList = Convert.ToString(Cb_PrimaryGroupList.SelectedItem)

                    If GrpList = "All" Then
                        sqlComm = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        sqlComm = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = " & "'" & GrpList.Replace("'", "''") & "'"
                    End If
                Else
                    sqlComm = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

                End If

                Ledconn.Open()
                Try
                    Dim adp As New Odbc.OdbcDataAdapter(sqlComm, Ledconn)
                    adp.Fill(LedTbl)
                Finally
                    Ledconn.Close()
                End Try

                For Each dr As DataRow In LedTbl.Rows

                    ' Duplicates are checked against the combo, which holds the same names as the
                    ' checklist plus the placeholder.
                    If Cbo_LedgerName.Items.Contains(dr.Item(0)) Then

                    Else
                        If dr.Item(0) = Nothing Then
                            Continue For
                        End If

                        ' Any name containing "Profit & Loss A/c" is left out of all three lists,
                        ' so it cannot be chosen in this mode.
                        If dr.Item(0).ToString.Contains("Profit & Loss A/c") Then
                            Continue For
                        Else
                            Chk_SelectLedger.Items.Add(dr.Item(0))
                            Cbo_LedgerName.Items.Add(dr.Item(0))
                            lst.Add(dr.Item(0))
                        End If
                    End If

                Next

                Try
                    MySource.AddRange(lst.ToArray)
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                ' Selecting index 0 shows the placeholder. It also raises SelectedIndexChanged,
                ' which finds no matching checklist entry.
                Cbo_LedgerName.SelectedIndex = 0

            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim Ledconn As New Odbc.OdbcConnection
                Dim LedTbl As New DataTable

                Try
                    If IntPtr.Size = 4 Then
                        Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledconn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try

                Dim sqlComm As String = ""

                If Chk_PrimaryGroup.Checked = True Then

                    Dim GrpList As String = Nothing

                    GrpList = Convert.ToString(Cb_PrimaryGroupList.SelectedItem)

                    If GrpList = "All" Then
                        ' This branch mirrors the all-ledgers branch above but reads
                        ' LedgerUnderExpensesGroup. The group filter and the exclusion rules are
                        ' the same.
                        sqlComm = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        sqlComm = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = " & "'" & GrpList.Replace("'", "''") & "'"
                    End If


                Else
                    sqlComm = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

                End If

                Ledconn.Open()
                Try
                    Dim adp As New Odbc.OdbcDataAdapter(sqlComm, Ledconn)
                    adp.Fill(LedTbl)
                Finally
                    Ledconn.Close()
                End Try

                For Each dr As DataRow In LedTbl.Rows

                    If Cbo_LedgerName.Items.Contains(dr.Item(0)) Then

                    Else
                        If dr.Item(0) = Nothing Then
                            Continue For
                        End If

                        ' The profit and loss exclusion applies in the expense scope as well.
                        If dr.Item(0).ToString.Contains("Profit & Loss A/c") Then
                            Continue For
                        Else
                            Chk_SelectLedger.Items.Add(dr.Item(0))
                            Cbo_LedgerName.Items.Add(dr.Item(0))
                            lst.Add(dr.Item(0))
                        End If

                    End If

                Next

                Try
                    MySource.AddRange(lst.ToArray)
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                ' Resetting to the placeholder keeps combo index i+1 aligned with checklist index
                ' i for the entries just added.
                Cbo_LedgerName.SelectedIndex = 0

            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End If


        ' The progress bar ends whether the query succeeded, failed with a message, or no scope
        ' button was checked and no query ran.
        EndProgressBar()

    End Sub

End Class
