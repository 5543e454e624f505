' Lets the user choose one or more ledger parent groups, read over ODBC from a local data source
' on port 9000, and passes the choice back through shared variables. Load clears DB_OnlyOneParent
' and calls LoadGroup. LoadGroup picks a query from DB_Ledgers_Status, DB_PriGrp_Status and
' DB_PriGrp_Name, then fills a checked list and a combo box with distinct parent names and gives
' the combo autocomplete. Choosing a combo entry checks the matching list item, and the select-all
' box checks or unchecks them all. OK copies the checked names into DB_PriGrp_List before closing,
' and Cancel empties that list.
Imports System.Data.Odbc

Public Class Frm_SelectLedgerBasedOnParent

    ''' <summary>
    ''' Collects each parent name as it is added, in the same order as the combo items after the
    ''' placeholder. It is copied into MySource once loading ends.
    ''' </summary>
    Dim lst As New List(Of String)()
    ''' <summary>
    ''' Autocomplete source for the combo. LoadGroup clears it together with lst so that reloading
    ''' does not stack duplicate suggestions.
    ''' </summary>
    Dim MySource As New AutoCompleteStringCollection()

    Private Sub Frm_SelectLedgerBasedOnParent_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Reset on every load, so a single parent chosen in an earlier session does not survive
        ' when OK is later pressed with zero or several items checked.
        DB_OnlyOneParent = Nothing

        LoadGroup()

    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        ' Cancel empties DB_PriGrp_List, so the caller sees no selection. Close_LoadingBox is set
        ' to "Close" here, while OK resets it to "".
        Close_LoadingBox = "Close"
        EndProgressBar()
        DB_PriGrp_List.Clear()

        Me.Close()

    End Sub

    Private Sub Btn_Ok_Click(sender As Object, e As EventArgs) Handles Btn_Ok.Click

        ' DB_OnlyOneParent is filled only when exactly one item is checked, so this loop runs
        ' once. With none or several checked it keeps the Nothing set at load.
        If Chk_SelectParent.CheckedItems.Count = 1 Then
            For i As Integer = 0 To Chk_SelectParent.CheckedItems.Count - 1 Step +1
                DB_OnlyOneParent = Chk_SelectParent.CheckedItems(i).ToString

            Next

        End If


        Try
            ' Rebuilt from scratch so it holds exactly the checked names, in list order. For
            ' example, checking "Bank Accounts" and "Cash" gives a two-item list.
            DB_PriGrp_List.Clear()

            For i As Integer = 0 To Chk_SelectParent.CheckedItems.Count - 1 Step +1
                DB_PriGrp_List.Add(Chk_SelectParent.CheckedItems(i).ToString)
            Next
            Me.Close()

        Catch ex As Exception
            ' The form closes whether or not copying failed, so a failure can leave DB_PriGrp_List
            ' partly filled.
            Me.Close()
        End Try

        ' Still runs after Me.Close, because Close does not end this handler.
        Close_LoadingBox = ""
    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        ' CheckedChanged fires on both check and uncheck, and the ElseIf branch covers every
        ' unchecked case.
        If Chk_SelectAll.Checked = True Then
            Call SelectAll(Chk_SelectParent)
        ElseIf Chk_SelectAll.Checked = False Then
            Call UnSelectAll(Chk_SelectParent)
        End If
    End Sub

    ''' <summary>
    ''' Clears both lists, queries the data source for parent names by ledger category, and refills
    ''' the checked list, combo and autocomplete. Every query error is swallowed, so a failed load
    ''' shows only the combo placeholder.
    ''' </summary>
    Private Sub LoadGroup()

        ' Host-application screen updating and alerts are turned off for the length of the query
        ' and turned back on at the end of this method.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        STartProgressBar()

        Chk_SelectParent.Items.Clear()

        Cbo_ParentName.Items.Clear()
        lst.Clear()
        MySource.Clear()

        ' The placeholder sits at index 0. Selecting it later fires SelectedIndexChanged, but it
        ' matches no list item, so nothing is checked.
        Cbo_ParentName.Items.Add("--Please Select Parent Name--")

        ' The four branches differ only in their queries. If DB_Ledgers_Status matches none of
        ' them, only the placeholder is loaded and no combo item is selected.
        If DB_Ledgers_Status = "All" Then
            Try
                Dim tn_ODBC As New OdbcConnection()
                Dim Dt_ODBC As New DataTable

                Try

                    ' The DSN name is chosen from pointer size, so a 32-bit process and a 64-bit
                    ' process each use their own DSN. If neither size matches, tn_ODBC stays the
                    ' empty connection from the line above, and Open later throws into the outer
                    ' Catch.
                    If (IntPtr.Size = 4) Then
                        tn_ODBC = New OdbcConnection("DSN=TallyODBC_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        tn_ODBC = New OdbcConnection("DSN=TallyODBC64_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                    End If

                Catch ex As Exception

                End Try

                Dim SqlQuery As String = ""

                ' With a primary-group filter, "All" falls back to the balance query. A name
                ' containing "." is matched with Contains, and any other name with equality. For
                ' example, DB_PriGrp_Name "Sundry Debtors" yields Where $_PrimaryGroup = "Sundry
                ' Debtors". The name is inserted between double quotes exactly as given.
                If DB_PriGrp_Status = "True" Then

                    Dim PriGrp_List As String = Nothing
                    PriGrp_List = DB_PriGrp_Name

                    If PriGrp_List = "All" Then
                        ' Selects the parent of every ledger with a nonzero opening balance,
                        ' this-year balance, cash inflow or cash outflow. The unfiltered case
                        ' below uses the same text.
                        SqlQuery = "Select $Parent as [Parent] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else

                        If PriGrp_List.Contains(".") Then
                            SqlQuery = "Select $Parent as [Parent] from ListofAllLedgers Where $_PrimaryGroup Contains """ & PriGrp_List & """"
                        Else
                            SqlQuery = "Select $Parent as [Parent] from ListofAllLedgers Where $_PrimaryGroup = """ & PriGrp_List & """"
                        End If

                    End If

                Else
                    SqlQuery = "Select $Parent as [Parent] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If

                ' If Open or Fill throws, the outer Catch absorbs it, leaving the lists with only
                ' the placeholder and the combo selection unset.
                tn_ODBC.Open()

                Dim dta_ODBC As New OdbcDataAdapter(SqlQuery, tn_ODBC)
                dta_ODBC.Fill(Dt_ODBC)

                tn_ODBC.Close()

                ' Each row is kept only if it is not already in the list, is not equal to Nothing
                ' (which includes the empty string) and does not contain "Primary", a
                ' case-sensitive test. For example, rows "Cash", "Cash", "Primary" add just one
                ' "Cash".
                For Each dr As DataRow In Dt_ODBC.Rows

                    If Chk_SelectParent.Items.Contains(dr.Item(0)) Then

                    Else

                        If dr.Item(0) = Nothing Then
                        Else

                            If dr.Item(0).ToString.Contains("Primary") Then
                            Else
                                Chk_SelectParent.Items.Add(dr.Item(0))
                                Cbo_ParentName.Items.Add(dr.Item(0))
                                lst.Add(dr.Item(0))
                            End If

                        End If

                    End If

                Next

                Try
                    ' Autocomplete is built once, after the loop, from every collected name. Any
                    ' failure here is ignored, and the combo then still works without suggestions.
                    MySource.AddRange(lst.ToArray())
                    Cbo_ParentName.AutoCompleteCustomSource = MySource
                    Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                ' Shows the placeholder at first. This also raises SelectedIndexChanged, which
                ' checks nothing.
                Cbo_ParentName.SelectedIndex = 0

            Catch ex As Exception

            End Try

        ElseIf DB_Ledgers_Status = "Expense" Then

            ' Same logic as the "All" branch, but the default and "All" queries read the
            ' LedgerUnderExpensesGroup collection instead.
            Try
                Dim tn_ODBC As New OdbcConnection()
                Dim Dt_ODBC As New DataTable

                Try

                    If (IntPtr.Size = 4) Then
                        tn_ODBC = New OdbcConnection("DSN=TallyODBC_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        tn_ODBC = New OdbcConnection("DSN=TallyODBC64_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                    End If

                Catch ex As Exception

                End Try

                Dim SqlQuery As String = ""

                If DB_PriGrp_Status = "True" Then

                    Dim PriGrp_List As String = Nothing
                    PriGrp_List = DB_PriGrp_Name

                    If PriGrp_List = "All" Then
                        SqlQuery = "Select $Parent as [Parent] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else

                        If PriGrp_List.Contains(".") Then
                            SqlQuery = "Select $Parent as [Parent] from LedgerUnderExpensesGroup Where $_PrimaryGroup Contains """ & PriGrp_List & """"
                        Else
                            SqlQuery = "Select $Parent as [Parent] from LedgerUnderExpensesGroup Where $_PrimaryGroup = """ & PriGrp_List & """"
                        End If

                    End If

                Else
                    SqlQuery = "Select $Parent as [Parent] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If

                tn_ODBC.Open()

                Dim dta_ODBC As New OdbcDataAdapter(SqlQuery, tn_ODBC)
                dta_ODBC.Fill(Dt_ODBC)

                tn_ODBC.Close()

                For Each dr As DataRow In Dt_ODBC.Rows

                    If Chk_SelectParent.Items.Contains(dr.Item(0)) Then

                    Else

                        If dr.Item(0) = Nothing Then
                        Else

                            If dr.Item(0).ToString.Contains("Primary") Then
                            Else
                                Chk_SelectParent.Items.Add(dr.Item(0))
                                Cbo_ParentName.Items.Add(dr.Item(0))
                                lst.Add(dr.Item(0))
                            End If

                        End If

                    End If

                Next
                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_ParentName.AutoCompleteCustomSource = MySource
                    Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                Cbo_ParentName.SelectedIndex = 0
            Catch ex As Exception

            End Try

        ElseIf DB_Ledgers_Status = "SpecificRevenueLedgers" Then

            ' Here the default and "All" queries ignore balances and keep only parents of ledgers
            ' under six named primary groups. The filtered queries match those of the "All"
            ' branch.
            Try
                Dim tn_ODBC As New OdbcConnection()
                Dim Dt_ODBC As New DataTable

                Try

                    If (IntPtr.Size = 4) Then
                        tn_ODBC = New OdbcConnection("DSN=TallyODBC_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        tn_ODBC = New OdbcConnection("DSN=TallyODBC64_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                    End If

                Catch ex As Exception

                End Try

                Dim SqlQuery As String = ""

                If DB_PriGrp_Status = "True" Then

                    Dim PriGrp_List As String = Nothing
                    PriGrp_List = DB_PriGrp_Name

                    If PriGrp_List = "All" Then
                        SqlQuery = "Select $Parent as [Parent] From ListofAllLedgers Where $_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts'"
                    Else

                        If PriGrp_List.Contains(".") Then
                            SqlQuery = "Select $Parent as [Parent] from ListofAllLedgers Where $_PrimaryGroup Contains """ & PriGrp_List & """"
                        Else
                            SqlQuery = "Select $Parent as [Parent] from ListofAllLedgers Where $_PrimaryGroup = """ & PriGrp_List & """"
                        End If

                    End If

                Else
                    SqlQuery = "Select $Parent as [Parent] From ListofAllLedgers Where $_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts'"
                End If

                tn_ODBC.Open()

                Dim dta_ODBC As New OdbcDataAdapter(SqlQuery, tn_ODBC)
                dta_ODBC.Fill(Dt_ODBC)

                tn_ODBC.Close()

                For Each dr As DataRow In Dt_ODBC.Rows

                    If Chk_SelectParent.Items.Contains(dr.Item(0)) Then

                    Else

                        If dr.Item(0) = Nothing Then
                        Else

                            If dr.Item(0).ToString.Contains("Primary") Then
                            Else
                                Chk_SelectParent.Items.Add(dr.Item(0))
                                Cbo_ParentName.Items.Add(dr.Item(0))
                                lst.Add(dr.Item(0))
                            End If

                        End If

                    End If

                Next
                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_ParentName.AutoCompleteCustomSource = MySource
                    Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                Cbo_ParentName.SelectedIndex = 0
            Catch ex As Exception

            End Try

        ElseIf DB_Ledgers_Status = "Revenue" Then

            ' Identical in every query to the SpecificRevenueLedgers branch.
            Try
                Dim tn_ODBC As New OdbcConnection()
                Dim Dt_ODBC As New DataTable

                Try

                    If (IntPtr.Size = 4) Then
                        tn_ODBC = New OdbcConnection("DSN=TallyODBC_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        tn_ODBC = New OdbcConnection("DSN=TallyODBC64_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;" & "SERVER={(local)}")
                    End If

                Catch ex As Exception

                End Try

                Dim SqlQuery As String = ""

                If DB_PriGrp_Status = "True" Then

                    Dim PriGrp_List As String = Nothing
                    PriGrp_List = DB_PriGrp_Name

                    If PriGrp_List = "All" Then
                        SqlQuery = "Select $Parent as [Parent] From ListofAllLedgers Where $_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts'"
                    Else

                        If PriGrp_List.Contains(".") Then
                            SqlQuery = "Select $Parent as [Parent] from ListofAllLedgers Where $_PrimaryGroup Contains """ & PriGrp_List & """"
                        Else
                            SqlQuery = "Select $Parent as [Parent] from ListofAllLedgers Where $_PrimaryGroup = """ & PriGrp_List & """"
                        End If

                    End If

                Else
                    SqlQuery = "Select $Parent as [Parent] From ListofAllLedgers Where $_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts'"
                End If

                tn_ODBC.Open()

                Dim dta_ODBC As New OdbcDataAdapter(SqlQuery, tn_ODBC)
                dta_ODBC.Fill(Dt_ODBC)

                tn_ODBC.Close()

                For Each dr As DataRow In Dt_ODBC.Rows

                    If Chk_SelectParent.Items.Contains(dr.Item(0)) Then

                    Else

                        If dr.Item(0) = Nothing Then
                        Else

                            If dr.Item(0).ToString.Contains("Primary") Then
                            Else
                                Chk_SelectParent.Items.Add(dr.Item(0))
                                Cbo_ParentName.Items.Add(dr.Item(0))
                                lst.Add(dr.Item(0))
                            End If

                        End If

                    End If

                Next

                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_ParentName.AutoCompleteCustomSource = MySource
                    Cbo_ParentName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_ParentName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                Cbo_ParentName.SelectedIndex = 0
            Catch ex As Exception

            End Try

        End If
        ' Reached even after a failed query, because every branch swallows its own exceptions.
        ' Screen updating and alerts are then restored.
        EndProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Checks and highlights every list item whose text equals the chosen combo entry. It never
    ''' unchecks anything, so repeated choices add to the selection. If SelectedItem is Nothing,
    ''' ToString throws and the exception is silently ignored.
    ''' </summary>
    Private Sub Cbo_ParentName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_ParentName.SelectedIndexChanged

        Try
            Dim tmp_ParentName As String = Cbo_ParentName.SelectedItem.ToString()
            For i = 0 To Chk_SelectParent.Items.Count - 1
                If tmp_ParentName = Chk_SelectParent.Items(i).ToString() Then
                    Chk_SelectParent.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectParent.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Cbo_ParentName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_ParentName.KeyDown
        ' Keeps the drop-down closed while the user types, so the autocomplete suggestions are not
        ' covered by the full item list.
        Cbo_ParentName.DroppedDown = False
    End Sub

End Class
