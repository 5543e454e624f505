' Fills and searches the ledger pickers on the form's monthly tab by querying an ODBC accounting
' data source. LoadValidLedger1 rebuilds the ledger combo box, its checked list, the list `lst`
' and the autocomplete source `MySource` from one query picked by the scope radio buttons (all
' ledgers, expense ledgers or revenue groups) and the optional primary-group filter.
' Btn_ShowLedger_Click runs a matching name-contains search into the separate list
' Chlb_Conledger1. Choosing a combo entry ticks the same name in Chk_SelectLedger1, and the
' select-all check boxes hand their lists to SelectAll or UnSelectAll. Both loaders turn off the
' host application's screen updating and alerts while they run.
Imports System.Data.Odbc
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below can bind their CheckedChanged events to
    ''' these controls.
    ''' </summary>
    Friend WithEvents Chk_SelectAll1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Holds the same ledger names as Cbo_LedgerName1 minus the placeholder, in the same order, so
    ''' a combo choice can be matched to an entry here by text.
    ''' </summary>
    Friend WithEvents Chk_SelectLedger1 As System.Windows.Forms.CheckedListBox
    ''' <summary>
    ''' Search text for Btn_ShowLedger_Click; it is trimmed before use, and a blank or
    ''' whitespace-only value stops the search.
    ''' </summary>
    Friend WithEvents Txt_Mon_Contains As System.Windows.Forms.TextBox
    Friend WithEvents Chk_MCon_SelectAll As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Receives only the results of the name-contains search, kept apart from Chk_SelectLedger1.
    ''' </summary>
    Friend WithEvents Chlb_Conledger1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Chk_GrpSelectAll1 As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Rebuilds the ledger pickers for the year typed in Txt_FinYear; exactly one scope radio
    ''' button decides which query runs, and if none is checked the lists are only cleared.
    ''' </summary>
    Public Sub LoadValidLedger1()

        ' Screen updating and alerts stay off until the end of the method, where both are switched
        ' back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Checked before anything is cleared, so an empty year leaves the lists from the previous
        ' load untouched.
        If Txt_FinYear.Text = "" Then
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' All four collections are emptied together because they are refilled in step from the
        ' same rows; without this a reload would append a second copy of each name.
        Cbo_LedgerName1.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Chk_SelectLedger1.Items.Clear()

        ' The placeholder sits at index 0, which is why the final step sets SelectedIndex to 0 and
        ' why the combo's item count is one more than the checked list's.
        Cbo_LedgerName1.Items.Add("--Please Select Ledger Name--")
        FinYearStart = Txt_FinYear.Text
        ' With the text as the left operand, + converts it to a number rather than joining
        ' strings, so a year of 2023 gives FinYearEnd 2024.
        FinYearEnd = Txt_FinYear.Text + 1
        STartProgressBar()
        ' The three scope branches differ only in the query text: the all-ledgers and expense
        ' branches read different tables, and the revenue branch limits ListofAllLedgers to six
        ' primary groups.
        If Rb_All_Ledger1.Checked = True Then
            Try
                Dim TC1 As New OdbcConnection
                Dim Dt_TCAT As New DataTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the running process.
                    If IntPtr.Size = 4 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str As String = ""
                ' With the primary-group box unticked, or with "All" picked, only ledgers whose
                ' opening balance, this year's balance, cash inflow or cash outflow is nonzero are
                ' listed; picking a specific group drops that balance test.
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1 As String = Nothing
                    str1 = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1 = "All" Then
                        Str = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        ' A group name containing a dot is matched with Contains, any other with
                        ' exact equality; the name is put between double quotes in the query text.
                        If str1.Contains(".") = True Then
                            Str = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup Contains """ & str1 & """"
                        Else
                            Str = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & str1 & """"
                        End If
                    End If
                Else
                    Str = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If
                ' The connection is closed in the Finally block whether or not Fill succeeds, and
                ' any failure in Open or Fill falls through to the empty Catch, leaving the lists
                ' as cleared.
                TC1.Open()
                Try
                    Dim tallyda As New OdbcDataAdapter(Str, TC1)
                    tallyda.Fill(Dt_TCAT)
                Finally
                    TC1.Close()
                End Try
                ' Each row's first column is the ledger name; a name is added only if it is not
                ' already in the combo, is not equal to Nothing and does not contain "Profit &
                ' Loss A/c".
                For Each row As DataRow In Dt_TCAT.Rows
                    ' Duplicates are detected through the combo's items, so the checked list and
                    ' lst stay in step with the combo; a row repeating a name already loaded is
                    ' dropped from all three.
                    If Cbo_LedgerName1.Items.Contains(row.Item(0)) Then
                        Continue For
                    Else
                        If row.Item(0) = Nothing Then
                            Continue For
                        Else
                            If row.Item(0).ToString.Contains("Profit & Loss A/c") = True Then
                                Continue For
                            Else
                                ' The same value goes into all three collections in the same
                                ' order, which keeps Chk_SelectLedger1 index i matching combo
                                ' index i + 1.
                                Chk_SelectLedger1.Items.Add(row.Item(0))
                                Cbo_LedgerName1.Items.Add(row.Item(0))
                                lst.Add(row.Item(0))
                            End If
                        End If
                    End If
                Next
                ' MySource is filled from lst after the loop, so autocomplete offers exactly the
                ' loaded ledger names and never the placeholder.
                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                ' Selecting the placeholder raises Cbo_LedgerName1_SelectedIndexChanged, which
                ' finds no matching ledger in the checked list and so ticks nothing.
                Cbo_LedgerName1.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf Rb_Exp_ledger1.Checked = True Then
            ' Same steps as the all-ledgers branch, but every query reads
            ' LedgerUnderExpensesGroup.
            Try
                Dim TC1 As New OdbcConnection
                Dim Dt_TCAT As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str As String = ""
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1 As String = Nothing
                    str1 = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1 = "All" Then
                        Str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        If str1.Contains(".") = True Then
                            Str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup Contains """ & str1 & """"
                        Else
                            Str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = """ & str1 & """"
                        End If
                    End If
                Else
                    Str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If
                TC1.Open()
                Try
                    Dim tallyda As New OdbcDataAdapter(Str, TC1)
                    tallyda.Fill(Dt_TCAT)
                Finally
                    TC1.Close()
                End Try
                For Each row As DataRow In Dt_TCAT.Rows
                    If Cbo_LedgerName1.Items.Contains(row.Item(0)) Then
                        Continue For
                    Else
                        If row.Item(0) = Nothing Then
                            Continue For
                        Else
                            If row.Item(0).ToString.Contains("Profit & Loss A/c") = True Then
                                Continue For
                            Else
                                Chk_SelectLedger1.Items.Add(row.Item(0))
                                Cbo_LedgerName1.Items.Add(row.Item(0))
                                lst.Add(row.Item(0))
                            End If
                        End If
                    End If
                Next
                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cbo_LedgerName1.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf Rb_MW_Revenue.Checked = True Then
            ' Revenue scope: the same steps, with the default query keeping only ledgers under
            ' Direct and Indirect Expenses and Incomes, Purchase Accounts and Sales Accounts.
            Try
                Dim TC1 As New OdbcConnection
                Dim Dt_TCAT As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str As String = ""
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1 As String = Nothing
                    str1 = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1 = "All" Then
                        ' The parentheses keep the group test and the balance test as separate
                        ' conditions joined by And, so a ledger must meet both.
                        Str = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                    Else
                        If str1.Contains(".") = True Then
                            ' A specific group chosen here replaces the six-group list entirely,
                            ' so any primary group can be loaded even under the revenue scope.
                            Str = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup Contains """ & str1 & """"
                        Else
                            Str = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & str1 & """"
                        End If
                    End If
                Else
                    Str = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                End If
                TC1.Open()
                Try
                    Dim tallyda As New OdbcDataAdapter(Str, TC1)
                    tallyda.Fill(Dt_TCAT)
                Finally
                    TC1.Close()
                End Try
                For Each row As DataRow In Dt_TCAT.Rows
                    If Cbo_LedgerName1.Items.Contains(row.Item(0)) Then
                        Continue For
                    Else
                        If row.Item(0) = Nothing Then
                            Continue For
                        Else
                            If row.Item(0).ToString.Contains("Profit & Loss A/c") = True Then
                                Continue For
                            Else
                                Chk_SelectLedger1.Items.Add(row.Item(0))
                                Cbo_LedgerName1.Items.Add(row.Item(0))
                                lst.Add(row.Item(0))
                            End If
                        End If
                    End If
                Next
                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cbo_LedgerName1.SelectedIndex = 0
            Catch ex As Exception
            End Try
        End If
        ' Reached whether the query succeeded or failed, since every branch swallows its
        ' exceptions.
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    ''' <summary>
    ''' Wired to Click rather than CheckedChanged; it runs only while the button ends up checked,
    ''' then shows the contains panel with an empty search box and result list and hides the grouped
    ''' and equal panels.
    ''' </summary>
    Private Sub Rb_Mon_Contains_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Mon_Contains.Click
        If Rb_Mon_Contains.Checked = True Then
            Grp_Mon_Contains.Visible = True
            Txt_Mon_Contains.Text = ""
            Chlb_Conledger1.Items.Clear()
            Grp_Grouped1.Visible = False
            Grp_Equal1.Visible = False
            EmpRow()
        End If
    End Sub

    ''' <summary>
    ''' Ticks or unticks every entry of Chk_Grpledger1 by passing it to SelectAll or UnSelectAll.
    ''' </summary>
    Private Sub Chk_GrpSelectAll1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll1.CheckedChanged
        If Chk_GrpSelectAll1.Checked = True Then
            SelectAll(Chk_Grpledger1)
        Else
            UnSelectAll(Chk_Grpledger1)
        End If
    End Sub

    ''' <summary>
    ''' Reloads the grouped ledger list each time the group selection changes; any exception from
    ''' LoadValidLedgerGroup1 is swallowed, so the list simply stays as it was.
    ''' </summary>
    Private Sub Cbo_LoadGroup1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LoadGroup1.SelectedIndexChanged
        Try
            LoadValidLedgerGroup1()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Empties only the grouped ledger list; the other pickers are left unchanged.
    ''' </summary>
    Private Sub Btn_Mon_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Mon_Par_Clear.Click
        Try
            Chk_Grpledger1.Items.Clear()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closes the dropdown on every key press, leaving typed text to the SuggestAppend autocomplete
    ''' set up in LoadValidLedger1.
    ''' </summary>
    Private Sub Cbo_LedgerName1_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName1.KeyDown
        Me.Cbo_LedgerName1.DroppedDown = False
    End Sub

    ''' <summary>
    ''' Ticks and highlights the checked-list entry whose text equals the chosen combo item; earlier
    ''' ticks are never cleared, so successive choices build up a selection.
    ''' </summary>
    Private Sub Cbo_LedgerName1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName1.SelectedIndexChanged
        Try
            Dim ComboSel As String = Cbo_LedgerName1.SelectedItem.ToString()
            ' All entries are scanned rather than stopping at the first hit, but LoadValidLedger1
            ' never adds a name twice, so at most one matches.
            For LCount As Integer = 0 To Chk_SelectLedger1.Items.Count - 1
                If ComboSel = Chk_SelectLedger1.Items(LCount).ToString() Then
                    ' If SelectedItem is Nothing, for example right after the items are cleared,
                    ' ToString throws and the empty Catch makes the handler do nothing.
                    Chk_SelectLedger1.SetItemCheckState(LCount, CheckState.Checked)
                    Chk_SelectLedger1.SetSelected(LCount, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ticks or unticks every ledger in Chk_SelectLedger1 through SelectAll or UnSelectAll.
    ''' </summary>
    Private Sub Chk_SelectAll1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll1.CheckedChanged
        If Chk_SelectAll1.Checked = True Then
            SelectAll(Chk_SelectLedger1)
        Else
            UnSelectAll(Chk_SelectLedger1)
        End If
    End Sub

    ''' <summary>
    ''' Searches ledgers whose name contains the typed text, using the same scope radio buttons and
    ''' primary-group choice as LoadValidLedger1, and lists the hits in Chlb_Conledger1.
    ''' </summary>
    Private Sub Btn_ShowLedger_Click(sender As Object, e As EventArgs) Handles Btn_ShowLedger.Click

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Trim means text such as "   " counts as empty; a value such as "  Rent " is searched as
        ' "Rent".
        If Trim(Txt_Mon_Contains.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        STartProgressBar()
        ' Cleared before the query, so each search replaces the previous results instead of adding
        ' to them.
        Chlb_Conledger1.Items.Clear()
        If Rb_All_Ledger1.Checked = True Then
            Try
                Dim TC1 As New OdbcConnection
                Dim Dt_TCAT As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                ' The trimmed search text is kept in the field ContainsLedger and passed to the
                ' query as its parameter.
                ContainsLedger = Trim(Txt_Mon_Contains.Text)
                Dim str As String = ""
                ' Unlike the loader, this search applies no balance test, and a specific group is
                ' always matched by exact equality, even when its name contains a dot.
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1 As String = Nothing
                    str1 = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1 = "All" Then
                        str = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains ?"
                    Else
                        ' The ? is the only parameter marker and comes before the quoted group
                        ' name, so the single parameter added below fills it.
                        str = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains ? And $_PrimaryGroup = """ & str1 & """"
                    End If
                Else
                    str = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains ?"
                End If
                TC1.Open()
                Try
                    Dim tallyda As New OdbcDataAdapter(str, TC1)
                    ' ODBC parameters bind by position, so the name "Name" does not affect which
                    ' marker gets the value; passing the text as a parameter keeps it out of the
                    ' query string.
                    tallyda.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                    tallyda.Fill(Dt_TCAT)
                Finally
                    TC1.Close()
                End Try
                ' Duplicates are checked against Chlb_Conledger1 itself, because this search does
                ' not touch the combo or the main checked list.
                For Each row As DataRow In Dt_TCAT.Rows
                    If Chlb_Conledger1.Items.Contains(row.Item(0)) Then
                        Continue For
                    Else
                        If row.Item(0) = Nothing Then
                            Continue For
                        Else
                            If row.Item(0).ToString.Contains("Profit & Loss A/c") = True Then
                                Continue For
                            Else
                                ' Only the result list gets the name; lst, MySource and the combo
                                ' keep what LoadValidLedger1 loaded.
                                Chlb_Conledger1.Items.Add(row.Item(0))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        ElseIf Rb_Exp_ledger1.Checked = True Then
            Try
                Dim TC1 As New OdbcConnection
                Dim Dt_TCAT As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                ' Same search against LedgerUnderExpensesGroup.
                ContainsLedger = Trim(Txt_Mon_Contains.Text)
                Dim str As String = ""
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1 As String = Nothing
                    str1 = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1 = "All" Then
                        str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains ?"
                    Else
                        str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains ? And $_PrimaryGroup = """ & str1 & """"
                    End If
                Else
                    str = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains ?"
                End If
                TC1.Open()
                Try
                    Dim tallyda As New OdbcDataAdapter(str, TC1)
                    tallyda.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                    tallyda.Fill(Dt_TCAT)
                Finally
                    TC1.Close()
                End Try
                For Each row As DataRow In Dt_TCAT.Rows
                    If Chlb_Conledger1.Items.Contains(row.Item(0)) Then
                        Continue For
                    Else
                        If row.Item(0) = Nothing Then
                            Continue For
                        Else
                            If row.Item(0).ToString.Contains("Profit & Loss A/c") = True Then
                                Continue For
                            Else
                                Chlb_Conledger1.Items.Add(row.Item(0))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        ElseIf Rb_MW_Revenue.Checked = True Then
            Try
                Dim TC1 As New OdbcConnection
                Dim Dt_TCAT As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TC1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                ContainsLedger = Trim(Txt_Mon_Contains.Text)
                Dim str As String = ""
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1 As String = Nothing
                    str1 = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1 = "All" Then
                        ' With "All" the search stays inside the six revenue and expense groups,
                        ' giving the same query as when the primary-group box is unticked.
                        str = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains ?"
                    Else
                        ' A specific group replaces the six-group restriction, as in the loader.
                        str = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains ? And $_PrimaryGroup = """ & str1 & """"
                    End If
                Else
                    str = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains ?"
                End If
                TC1.Open()
                Try
                    Dim tallyda As New OdbcDataAdapter(str, TC1)
                    tallyda.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                    tallyda.Fill(Dt_TCAT)
                Finally
                    TC1.Close()
                End Try
                For Each row As DataRow In Dt_TCAT.Rows
                    If Chlb_Conledger1.Items.Contains(row.Item(0)) Then
                        Continue For
                    Else
                        If row.Item(0) = Nothing Then
                            Continue For
                        Else
                            If row.Item(0).ToString.Contains("Profit & Loss A/c") = True Then
                                Continue For
                            Else
                                Chlb_Conledger1.Items.Add(row.Item(0))
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try
        End If
        ' Screen updating and alerts are switched back on after every search branch, including one
        ' that failed.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub

    ''' <summary>
    ''' Ticks or unticks every entry in the search results through SelectAll or UnSelectAll.
    ''' </summary>
    Private Sub Chk_MCon_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_MCon_SelectAll.CheckedChanged
        If Chk_MCon_SelectAll.Checked = True Then
            SelectAll(Chlb_Conledger1)
        Else
            UnSelectAll(Chlb_Conledger1)
        End If
    End Sub

    ''' <summary>
    ''' Ticks or unticks every voucher type in Chk_Ext_VchType1 through SelectAll or UnSelectAll.
    ''' </summary>
    Private Sub Chk_AllVchSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_AllVchSelectAll.CheckedChanged
        If Chk_AllVchSelectAll.Checked = True Then
            SelectAll(Chk_Ext_VchType1)
        Else
            UnSelectAll(Chk_Ext_VchType1)
        End If
    End Sub
End Class
