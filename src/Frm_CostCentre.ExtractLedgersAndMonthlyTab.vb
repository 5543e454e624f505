' Fills the cost-centre form's ledger pickers with names read from a local ODBC data source, and
' handles the monthly tab's selection controls. LoadValidLedger and LoadContainsLedger each pick a
' source table and filter from whichever of three ledger-scope radio buttons is checked and from
' the optional primary-group choice. Each then runs the query and adds every distinct, non-blank
' name to the on-screen lists. LoadContainsLedger first stores the trimmed search text in
' ContainsLedger, and NameContainsLedger reads that field to keep only matching names. Both
' methods switch off host screen updating and alerts while they work and switch them back on at
' the end, and the monthly handlers toggle group-box visibility, record current choices in shared
' status fields, and check or uncheck list items.
Imports System.Data.Odbc

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds every ledger list from scratch. The checked list, the combo, lst and the
    ''' auto-complete source are all cleared first, so repeated calls don't pile up names, and the
    ''' combo gets a placeholder at index 0 that the real ledgers follow.
    ''' </summary>
    Sub LoadValidLedger()
        STartProgressBar()
        ' Screen updating and alerts stay off through the query and list filling, and are switched
        ' back on after whichever branch below ran.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        ' Only one scope branch runs, chosen by the first checked radio in this order; if none is
        ' checked, the combo holds only the placeholder.
        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim Odbccon As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matching the process bitness is used. Any error here is swallowed and the
                    ' empty connection created above remains; Open then fails on it and the outer
                    ' handler shows the message.
                    If IntPtr.Size = 4 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim query As String = ""
                ' With no group filter, or with "All", only ledgers with a nonzero opening
                ' balance, this-year balance, cash inflow or cash outflow are listed. A specific
                ' group replaces that condition with a group match alone.
                If Chk_PrimaryGroup.Checked = True Then
                    Dim Select_Group As String = Nothing
                    Select_Group = Cb_PrimaryGroupList.SelectedItem.ToString
                    If Select_Group = "All" Then
                        query = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        ' A group name containing a dot is matched with the query's Contains
                        ' operator rather than equality, so any primary group whose name includes
                        ' that text qualifies; other names must match exactly. The name is placed
                        ' inside double quotes in the query text.
                        If Select_Group.Contains(".") Then
                            query = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup Contains """ & Select_Group & """"
                        Else
                            query = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & Select_Group & """"
                        End If
                    End If
                Else
                    query = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If
                ' Open sits outside the inner Try, so a failed Open goes straight to the outer
                ' handler; once the connection is open, the Finally closes it even if Fill throws.
                Odbccon.Open()
                Try
                    Dim sda As New Odbc.OdbcDataAdapter(query, Odbccon)
                    sda.Fill(Dt)
                Finally
                    Odbccon.Close()
                End Try
                ' Column 0 is the Name alias. A name already in the combo is skipped, so a name
                ' returned twice appears once. In VB an empty string compares equal to Nothing, so
                ' blank names are skipped too. Each kept name goes into the checked list, the
                ' combo and lst in the same order.
                For Each dr As DataRow In Dt.Rows()
                    If Cbo_LedgerName.Items.Contains(dr(0)) Then
                    Else
                        If (dr(0) = Nothing) Then
                        Else
                            Chk_SelectLedger.Items.Add(dr(0))
                            Cbo_LedgerName.Items.Add(dr(0))
                            lst.Add(dr(0))
                        End If
                    End If

                Next
                Try
                    ' lst feeds the combo's auto-complete list, so typing suggests and appends
                    ' from the ledgers just loaded. A failure in this setup is ignored and leaves
                    ' the filled lists in place.
                    MySource.AddRange(lst.ToArray)
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                ' Index 0 shows the placeholder rather than the first ledger.
                Cbo_LedgerName.SelectedIndex = 0
            Catch ex As Exception
                ' Any failure in connecting, querying or filling is shown to the user, and the
                ' method still goes on to end the progress bar and restore the host settings.
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim Odbccon As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim query As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim Select_Group As String = Nothing
                    Select_Group = Cb_PrimaryGroupList.SelectedItem.ToString
                    If Select_Group = "All" Then
                        ' Same filters as the all-ledgers branch, read from the expenses-group
                        ' ledger table instead.
                        query = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        If Select_Group.Contains(".") Then
                            query = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup Contains """ & Select_Group & """"
                        Else
                            query = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = """ & Select_Group & """"
                        End If
                    End If
                Else
                    query = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If
                Odbccon.Open()
                Try
                    Dim sda As New Odbc.OdbcDataAdapter(query, Odbccon)
                    sda.Fill(Dt)
                Finally
                    Odbccon.Close()
                End Try
                ' Same de-duplication and blank check as the all-ledgers branch.
                For Each dr As DataRow In Dt.Rows
                    If Cbo_LedgerName.Items.Contains(dr(0)) Then
                    Else
                        If (dr(0) = Nothing) Then
                        Else
                            Chk_SelectLedger.Items.Add(dr(0))
                            Cbo_LedgerName.Items.Add(dr(0))
                            lst.Add(dr(0))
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
                Cbo_LedgerName.SelectedIndex = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_Ext_Revenue.Checked = True Then
            Try
                Dim Odbccon As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim query As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim Select_Group As String = Nothing
                    Select_Group = Cb_PrimaryGroupList.SelectedItem.ToString
                    If Select_Group = "All" Then
                        ' For "All" or no group filter, only ledgers under the six income,
                        ' expense, purchase and sales primary groups are listed, and of those only
                        ' ones with a nonzero balance or cash flow. Example: a Sales Accounts
                        ' ledger with zero opening balance but a nonzero this-year balance is
                        ' listed; a ledger under any other primary group is not, whatever its
                        ' balances.
                        query = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                    Else
                        ' A specific group skips both the six-group list and the balance
                        ' condition. It matches by Contains when the name has a dot and by
                        ' equality otherwise.
                        If Select_Group.Contains(".") Then
                            query = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup Contains """ & Select_Group & """"
                        Else
                            query = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & Select_Group & """"
                        End If
                    End If
                Else
                    query = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                End If
                Odbccon.Open()
                Try
                    Dim sda As New Odbc.OdbcDataAdapter(query, Odbccon)
                    sda.Fill(Dt)
                Finally
                    Odbccon.Close()
                End Try
                For Each dr As DataRow In Dt.Rows()
                    If Cbo_LedgerName.Items.Contains(dr(0)) Then
                    Else
                        If (dr(0) = Nothing) Then
                        Else
                            Chk_SelectLedger.Items.Add(dr(0))
                            Cbo_LedgerName.Items.Add(dr(0))
                            lst.Add(dr(0))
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
                Cbo_LedgerName.SelectedIndex = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' Reached after whichever branch ran, including after a reported error.
        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

#Region "New Screen"

    ''' <summary>
    ''' Lists ledgers whose names contain the typed text, for the containing screen. Unlike
    ''' LoadValidLedger, it applies no balance condition, matches a chosen group only by equality,
    ''' and fills only Chk_Containing.
    ''' </summary>
    Private Sub LoadContainsLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A blank or whitespace-only entry stops here. The host settings are restored before
        ' leaving because the restore at the end of the method is skipped.
        If (Trim(Txt_Containing.Text) = "") Then
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End If
        ' ContainsLedger must be set before the loops below, because NameContainsLedger reads this
        ' field rather than the text box. Trimming means " bank " searches for "bank".
        ContainsLedger = Trim(Txt_Containing.Text)
        GlobalVariable1.STartProgressBar()
        ' Only the containing list is cleared; the combo and auto-complete lists filled by
        ' LoadValidLedger keep their contents.
        Chk_Containing.Items.Clear()
        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim Odbccon As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim query As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim Select_Group As String = Nothing
                    Select_Group = Cb_PrimaryGroupList.SelectedItem.ToString
                    If Select_Group = "All" Then
                        ' Here "All" and no group filter both return every ledger in the table,
                        ' with no balance condition.
                        query = "Select $Name as [Name] from ListofAllLedgers"
                    Else
                        query = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & Select_Group & """"
                    End If
                Else
                    query = "Select $Name as [Name] from ListofAllLedgers"
                End If
                Odbccon.Open()
                Try
                    Dim sda As New Odbc.OdbcDataAdapter(query, Odbccon)
                    sda.Fill(Dt)
                Finally
                    Odbccon.Close()
                End Try
                ' Duplicates are checked against Chk_Containing itself, and a name is added only
                ' when NameContainsLedger finds the search text in it.
                For Each dr As DataRow In Dt.Rows()
                    If Chk_Containing.Items.Contains(dr(0)) Then
                    Else
                        If (dr(0) = Nothing) Then
                        ElseIf NameContainsLedger(dr(0)) Then
                            Chk_Containing.Items.Add(dr(0))
                        End If
                    End If

                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            Try
                Dim Odbccon As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim query As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim Select_Group As String = Nothing
                    Select_Group = Cb_PrimaryGroupList.SelectedItem.ToString
                    If Select_Group = "All" Then
                        query = "Select $Name as [Name] from LedgerUnderExpensesGroup"
                    Else
                        query = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = """ & Select_Group & """"
                    End If
                Else
                    query = "Select $Name as [Name] from LedgerUnderExpensesGroup"
                End If
                Odbccon.Open()
                Try
                    Dim sda As New Odbc.OdbcDataAdapter(query, Odbccon)
                    sda.Fill(Dt)
                Finally
                    Odbccon.Close()
                End Try
                For Each dr As DataRow In Dt.Rows()
                    If Chk_Containing.Items.Contains(dr(0)) Then
                    Else
                        If (dr(0) = Nothing) Then
                        ElseIf NameContainsLedger(dr(0)) Then
                            Chk_Containing.Items.Add(dr(0))
                        End If
                    End If

                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_Ext_Revenue.Checked = True Then
            Try
                Dim Odbccon As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Odbccon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim query As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim Select_Group As String = Nothing
                    Select_Group = Cb_PrimaryGroupList.SelectedItem.ToString
                    If Select_Group = "All" Then
                        ' Without a specific group, this branch takes every ledger in the six
                        ' income, expense, purchase and sales groups, whatever its balance, before
                        ' the name match is applied.
                        query = "Select $Name as [Name] from ListofAllLedgers where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')"
                    Else
                        query = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & Select_Group & """"
                    End If
                Else
                    query = "Select $Name as [Name] from ListofAllLedgers where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')"
                End If
                Odbccon.Open()
                Try
                    Dim sda As New Odbc.OdbcDataAdapter(query, Odbccon)
                    sda.Fill(Dt)
                Finally
                    Odbccon.Close()
                End Try
                For Each dr As DataRow In Dt.Rows()
                    If Chk_Containing.Items.Contains(dr(0)) Then
                    Else
                        If (dr(0) = Nothing) Then
                        ElseIf NameContainsLedger(dr(0)) Then
                            Chk_Containing.Items.Add(dr(0))
                        End If
                    End If

                Next

            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' Reached after every scope branch, including when an error was shown.
        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Returns True when the search text occurs anywhere in the name, ignoring case. Example: with
    ''' ContainsLedger "bank" and the name "Main Bank Account", IndexOf returns 5, so the result is
    ''' True; for "Petty Cash" it returns -1 and the result is False.
    ''' </summary>
    Private Function NameContainsLedger(value As Object) As Boolean
        ' Convert.ToString takes the Object cell value and the ContainsLedger field without a
        ' cast.
        Dim name As String = Convert.ToString(value)
        Dim fragment As String = Convert.ToString(ContainsLedger)
        Return name.IndexOf(fragment, StringComparison.OrdinalIgnoreCase) >= 0
    End Function

#End Region

    ''' <summary>
    ''' Choosing all voucher types hides the voucher-type list and its select-all box; the unchecked
    ''' state shows them so types can be picked.
    ''' </summary>
    Private Sub M_Rb_Ext_All_CheckedChanged(sender As Object, e As EventArgs) Handles M_Rb_Ext_All.CheckedChanged
        If M_Rb_Ext_All.Checked = True Then
            M_Chk_Ext_VchType.Visible = False
            M_Chk_Ext_SelectAll.Visible = False
        ElseIf M_Rb_Ext_All.Checked = False Then
            M_Chk_Ext_VchType.Visible = True
            M_Chk_Ext_SelectAll.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both when this radio becomes checked and when it is unchecked, so the
    ''' voucher-type list is cleared and reloaded on either change. Load errors are ignored, leaving
    ''' the list empty or partly filled.
    ''' </summary>
    Private Sub M_Rb_Ext_Select_CheckedChanged(sender As Object, e As EventArgs) Handles M_Rb_Ext_Select.CheckedChanged
        Try
            M_Chk_Ext_VchType.Items.Clear()
            SpecificVchTypeIn_MonthlyTab()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checking the box passes the voucher-type list to SelectAll, and unchecking it passes the
    ''' list to UnSelectAll; errors are ignored.
    ''' </summary>
    Private Sub M_Chk_Ext_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles M_Chk_Ext_SelectAll.CheckedChanged
        Try
            If M_Chk_Ext_SelectAll.Checked = True Then
                SelectAll(M_Chk_Ext_VchType)
            Else
                UnSelectAll(M_Chk_Ext_VchType)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Turning the group filter on shows and reloads the group list, then unchecks the three
    ''' selection-mode radios so the user picks a mode again with the new filter in force.
    ''' DB_PriGrp_Status holds the state as the strings "True" or "False", not as a Boolean.
    ''' </summary>
    Private Sub M_Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles M_Chk_PrimaryGroup.CheckedChanged
        Try
            If M_Chk_PrimaryGroup.Checked = True Then
                M_Cb_PrimaryGroupList.Visible = True
                M_LoadPrimaryGroup()
                M_Rb_Group.Checked = False
                M_Rb_Ledger.Checked = False
                M_Rb_Containing.Checked = False
                DB_PriGrp_Status = "True"
            ElseIf M_Chk_PrimaryGroup.Checked = False Then
                M_Cb_PrimaryGroupList.Visible = False
                DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This handler is bound to Click rather than CheckedChanged, so it runs on every click of the
    ''' radio, even on one that is already checked, and reloads each time. The scope and group
    ''' fields are written before the modal dialog opens, so they hold the current choices while it
    ''' runs.
    ''' </summary>
    Private Sub M_Rb_Group_CheckedChanged(sender As Object, e As EventArgs) Handles M_Rb_Group.Click
        If M_Rb_Group.Checked = True Then
            M_Grp_Grouped.Visible = True
            M_Cbo_LoadGroup.Items.Clear()
            M_Chk_Grpledger.Items.Clear()
            lst.Clear()
            If (M_Rb_All_Ledgers.Checked = True) Then
                DB_Ledgers_Status = "All"
            ElseIf (M_Rb_Exp_Ledgers.Checked = True) Then
                DB_Ledgers_Status = "Expense"
            ElseIf (Rb_MonthlyRevenue.Checked = True) Then
                DB_Ledgers_Status = "Revenue"
            End If
            If (M_Chk_PrimaryGroup.Checked = True) Then
                ' Read only when the group filter is on; otherwise DB_PriGrp_Name keeps whatever
                ' value it had before.
                DB_PriGrp_Name = M_Cb_PrimaryGroupList.SelectedItem.ToString()
            End If
            Dim D As New Frm_SelectLedgerBasedOnParent
            D.ShowDialog()
            D.Dispose()
            ' When Close_LoadingBox equals "Close" after the dialog, loading is skipped; any other
            ' value loads the grouped ledgers.
            If (Close_LoadingBox = "Close") Then
            Else
                M_LoadValidLedgerGroup()
            End If
            M_Grp_Equal.Visible = False
            M_Grp_Containing.Visible = False
            ' The progress bar is ended on both paths, after the dialog returns.
            GlobalVariable1.EndProgressBar()
        End If
    End Sub

    ''' <summary>
    ''' Also bound to Click. The placeholder is re-added at index 0 before M_LoadValidLedger adds
    ''' ledgers, so this combo starts the same way as the one in LoadValidLedger.
    ''' </summary>
    Private Sub M_Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles M_Rb_Ledger.Click
        If M_Rb_Ledger.Checked = True Then
            M_Grp_Equal.Visible = True
            M_Cbo_LedgerName.Items.Clear()
            M_Chk_SelectLedger.Items.Clear()
            M_Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            M_LoadValidLedger()
            M_Grp_Grouped.Visible = False
            M_Grp_Containing.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Resets the search text and results each time, so matches from an earlier search are not
    ''' shown.
    ''' </summary>
    Private Sub M_Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles M_Rb_Containing.Click
        If M_Rb_Containing.Checked = True Then
            M_Grp_Containing.Visible = True
            M_Txt_Containing.Text = ""
            M_Chk_Containing.Items.Clear()
            M_Grp_Grouped.Visible = False
            M_Grp_Equal.Visible = False
            EmpRow()
        End If
    End Sub

    ''' <summary>
    ''' Checks or unchecks every ledger, then turns off M_Chk_Ledgerwise whenever one or no ledger
    ''' ends up checked; with two or more checked it stays as the user set it. Example: in a list of
    ''' one ledger, select-all gives a count of 1, so ledger-wise output is turned off.
    ''' </summary>
    Private Sub M_Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles M_Chk_SelectAll.CheckedChanged
        If M_Chk_SelectAll.Checked = True Then
            SelectAll(M_Chk_SelectLedger)
            If M_Chk_SelectLedger.CheckedItems.Count > 1 Then
            ElseIf M_Chk_SelectLedger.CheckedItems.Count = 1 Then
                M_Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(M_Chk_SelectLedger)
            If M_Chk_SelectLedger.CheckedItems.Count > 1 Then
            ElseIf M_Chk_SelectLedger.CheckedItems.Count = 1 Then
                M_Chk_Ledgerwise.Checked = False
            ElseIf M_Chk_SelectLedger.CheckedItems.Count = 0 Then
                M_Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule for the grouped ledger list: a resulting count of 0 or 1 clears M_Chk_Ledgerwise,
    ''' and two or more leave it unchanged.
    ''' </summary>
    Private Sub M_Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles M_Chk_GrpSelectAll.CheckedChanged
        If M_Chk_GrpSelectAll.Checked = True Then
            SelectAll(M_Chk_Grpledger)
            If M_Chk_Grpledger.CheckedItems.Count > 1 Then
            ElseIf M_Chk_Grpledger.CheckedItems.Count = 1 Then
                M_Chk_Ledgerwise.Checked = False
            End If
        Else
            UnSelectAll(M_Chk_Grpledger)
            If M_Chk_Grpledger.CheckedItems.Count > 1 Then
            ElseIf M_Chk_Grpledger.CheckedItems.Count = 1 Then
                M_Chk_Ledgerwise.Checked = False
            ElseIf M_Chk_Grpledger.CheckedItems.Count = 0 Then
                M_Chk_Ledgerwise.Checked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears only the grouped ledger list; the group combo and the status fields keep their
    ''' values.
    ''' </summary>
    Private Sub M_Btn_Ext_Par_Clear_Click(sender As Object, e As EventArgs) Handles M_Btn_Ext_Par_Clear.Click
        Try
            M_Chk_Grpledger.Items.Clear()
        Catch ex As Exception
        End Try
    End Sub

End Class
