' Loads ledger names over ODBC into the monthly tab's lists, and switches which cost-centre panel
' the form shows. M_LoadValidLedger fills the ledger checklist, the ledger combo box and an
' autocomplete source through the shared lst and MySource. M_LoadContainsLedger fills a separate
' checklist by name substring and leaves those shared collections alone. Both loaders choose the
' table and filter from three ledger-type radio buttons and the primary-group option. Both turn
' off Excel screen updating and alerts while they work and turn them back on at the end. The radio
' handlers show one panel, hide the others and call the matching loader.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declaring these WithEvents lets handler methods bind to them with Handles clauses.
    ''' Grp_CostCentre, Grp_Category and Grp_Contains are the three panels the radio handlers below
    ''' swap between.
    ''' </summary>
    Friend WithEvents CC_Rb_Centre As RadioButton
    Friend WithEvents CC_Rb_Category As RadioButton
    Friend WithEvents Grp_CostCentre As GroupBox
    Friend WithEvents CC_Chk_SelectAll As CheckBox
    Friend WithEvents CC_Chk_SelectLedger As CheckedListBox
    Friend WithEvents CC_Cbo_LedgerName As ComboBox
    Friend WithEvents Grp_Category As GroupBox
    Friend WithEvents CC_Chk_Grpledger As CheckedListBox
    Friend WithEvents CC_Cbo_LoadGroup As ComboBox
    Friend WithEvents Grp_Contains As GroupBox
    Friend WithEvents CC_Txt_Containing As TextBox
    Friend WithEvents CC_Chk_Containing As CheckedListBox

    ''' <summary>
    ''' Rebuilds the ledger pick lists from scratch, so a second call replaces the first call's
    ''' results and never appends to them. Only the first checked option among all ledgers, expense
    ''' ledgers and monthly revenue runs. If none is checked, the combo box holds only the
    ''' placeholder and no index is selected.
    ''' </summary>
    Public Sub M_LoadValidLedger()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        M_Cbo_LedgerName.Items.Clear()
        M_Chk_SelectLedger.Items.Clear()
        lst.Clear()
        ' MySource is emptied in place here rather than replaced, and the same collection is
        ' handed to the combo box further down.
        MySource.Clear()
        ' The placeholder is added first so it sits at index 0, which each branch selects once
        ' loading ends.
        M_Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        If M_Rb_All_Ledgers.Checked Then
            Try
                Dim mycon As New OdbcConnection(), dt As New DataTable()
                Try
                    ' If IntPtr.Size is neither 4 nor 8, mycon stays the connection created by the
                    ' Dim, which has no connection string, and the Open call below then throws
                    ' into the outer Catch.
                    If IntPtr.Size = 4 Then
                        mycon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        mycon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim strcom As String = ""
                ' With the primary-group option on, "All" uses the same non-zero-balance filter as
                ' the option off. Any other group name replaces that filter with a match on the
                ' group, so zero-balance ledgers in the group are listed too. Names containing a
                ' dot use a Contains match and all others use equality. For example, "Misc.
                ' Expenses" gives $_PrimaryGroup Contains "Misc. Expenses", while "Sundry Debtors"
                ' gives $_PrimaryGroup = "Sundry Debtors".
                If M_Chk_PrimaryGroup.Checked Then
                    Dim SelectedGroupLedger As String = Nothing
                    ' SelectedItem is read without a check, so an empty selection throws here and
                    ' the error is reported by the branch's Catch.
                    SelectedGroupLedger = M_Cb_PrimaryGroupList.SelectedItem.ToString()

                    If SelectedGroupLedger = "All" Then
                        strcom = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        If SelectedGroupLedger.Contains(".") Then
                            strcom = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup Contains """ & SelectedGroupLedger & """"
                        Else
                            strcom = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & SelectedGroupLedger & """"
                        End If
                    End If
                Else
                    ' A ledger is kept when any one of its four balance or flow fields is
                    ' non-zero.
                    strcom = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If

                ' Open sits outside the inner Try, so the Finally only closes a connection that
                ' actually opened. An Open failure goes straight to the message box below.
                mycon.Open()
                Try
                    Dim da As New OdbcDataAdapter(strcom, mycon)
                    da.Fill(dt)
                Finally
                    mycon.Close()
                End Try

                ' Duplicates are checked against the combo box, which already holds the
                ' placeholder. Each kept name goes to all three collections in the same order, so
                ' checklist index i matches combo index i + 1 and lst index i. Null or empty names
                ' compare equal to Nothing under late binding and are skipped.
                For Each values As DataRow In dt.Rows
                    If M_Cbo_LedgerName.Items.Contains(values(0)) Then
                        Continue For
                    Else
                        If values(0) = Nothing Then
                            Continue For
                        Else
                            M_Chk_SelectLedger.Items.Add(values(0))
                            M_Cbo_LedgerName.Items.Add(values(0))
                            lst.Add(values(0))
                        End If
                    End If
                Next

                ' A failure while wiring autocomplete is ignored, so the lists still load even if
                ' suggestions do not.
                Try
                    MySource.AddRange(lst.ToArray())
                    M_Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    M_Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    M_Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                ' Selecting the placeholder puts the combo box back to "no ledger chosen" after
                ' the refill.
                M_Cbo_LedgerName.SelectedIndex = 0
            Catch ex As Exception
                ' On an error, rows added before the failure stay in the lists. The progress bar
                ' and Excel settings are still restored after the If block.
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf M_Rb_Exp_Ledgers.Checked Then
            Try
                Dim mycon As New OdbcConnection(), dt As New DataTable()
                Try
                    If IntPtr.Size = 4 Then
                        mycon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        mycon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim strcom As String = ""
                If M_Chk_PrimaryGroup.Checked Then
                    Dim SelectedGroupLedger As String = Nothing
                    SelectedGroupLedger = M_Cb_PrimaryGroupList.SelectedItem.ToString()

                    If SelectedGroupLedger = "All" Then
                        strcom = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        If SelectedGroupLedger.Contains(".") Then
                            strcom = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup Contains """ & SelectedGroupLedger & """"
                        Else
                            strcom = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = """ & SelectedGroupLedger & """"
                        End If
                    End If
                Else
                    strcom = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If

                mycon.Open()
                Try
                    Dim da As New OdbcDataAdapter(strcom, mycon)
                    da.Fill(dt)
                Finally
                    mycon.Close()
                End Try

                For Each values As DataRow In dt.Rows
                    If M_Cbo_LedgerName.Items.Contains(values(0)) Then
                        Continue For
                    Else
                        If values(0) = Nothing Then
                            Continue For
                        Else
                            M_Chk_SelectLedger.Items.Add(values(0))
                            M_Cbo_LedgerName.Items.Add(values(0))
                            lst.Add(values(0))
                        End If
                    End If
                Next

                Try
                    MySource.AddRange(lst.ToArray())
                    M_Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    M_Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    M_Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                M_Cbo_LedgerName.SelectedIndex = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_MonthlyRevenue.Checked Then
            Try
                Dim mycon As New OdbcConnection(), dt As New DataTable()
                Try
                    If IntPtr.Size = 4 Then
                        mycon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        mycon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim strcom As String = ""
                If M_Chk_PrimaryGroup.Checked Then
                    Dim SelectedGroupLedger As String = Nothing
                    SelectedGroupLedger = M_Cb_PrimaryGroupList.SelectedItem.ToString()

                    If SelectedGroupLedger = "All" Then
                        ' The parentheses are needed because And binds tighter than Or. Without
                        ' them, any ledger with a non-zero balance would pass the balance test
                        ' even if it sits outside the six groups.
                        strcom = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                    Else
                        If SelectedGroupLedger.Contains(".") Then
                            strcom = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup Contains """ & SelectedGroupLedger & """"
                        Else
                            ' A chosen group overrides the six-group restriction and the balance
                            ' filter, just as in the other branches.
                            strcom = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & SelectedGroupLedger & """"
                        End If
                    End If
                Else
                    strcom = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                End If

                mycon.Open()
                Try
                    Dim da As New OdbcDataAdapter(strcom, mycon)
                    da.Fill(dt)
                Finally
                    mycon.Close()
                End Try

                For Each values As DataRow In dt.Rows
                    If M_Cbo_LedgerName.Items.Contains(values(0)) Then
                        Continue For
                    Else
                        If values(0) = Nothing Then
                            Continue For
                        Else
                            M_Chk_SelectLedger.Items.Add(values(0))
                            M_Cbo_LedgerName.Items.Add(values(0))
                            lst.Add(values(0))
                        End If
                    End If
                Next

                Try
                    MySource.AddRange(lst.ToArray())
                    M_Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    M_Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    M_Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try

                M_Cbo_LedgerName.SelectedIndex = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        ' Reached on every path, because each branch catches its own errors.
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Searches for ledgers whose name contains the typed text and lists them in M_Chk_Containing
    ''' only. The combo box, lst and MySource are left untouched. Unlike M_LoadValidLedger, none of
    ''' these queries applies the non-zero-balance filter.
    ''' </summary>
    Private Sub M_LoadContainsLedger()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Blank or whitespace-only text stops the search before any query runs. Excel's settings
        ' are restored here because this path returns early.
        If Trim(M_Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Return
        End If

        STartProgressBar()
        M_Chk_Containing.Items.Clear()
        If M_Rb_All_Ledgers.Checked Then
            Try
                Dim mycon As New OdbcConnection(), dt As New DataTable()
                Try
                    If IntPtr.Size = 4 Then
                        mycon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        mycon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim strcom As String = ""
                ' ContainsLedger is assigned without a local declaration, so the trimmed search
                ' text stays available outside this method after the call.
                ContainsLedger = Trim(M_Txt_Containing.Text)

                If M_Chk_PrimaryGroup.Checked Then
                    Dim SelectedGroupLedger As String = Nothing
                    SelectedGroupLedger = M_Cb_PrimaryGroupList.SelectedItem.ToString()

                    If SelectedGroupLedger = "All" Then
                        ' Single quotes in the search text are doubled to keep the quoted literal
                        ' intact. For example, Director's becomes 'Director''s'. A chosen group
                        ' here always uses equality; there is no dot-triggered Contains rule in
                        ' this method.
                        strcom = "Select $Name as [Name] from ListofAllLedgers where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'"
                    Else
                        strcom = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And $_PrimaryGroup = """ & SelectedGroupLedger & """"
                    End If
                Else
                    strcom = "Select $Name as [Name] from ListofAllLedgers where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'"
                End If

                mycon.Open()
                Try
                    Dim da As New OdbcDataAdapter(strcom, mycon)
                    da.Fill(dt)
                Finally
                    mycon.Close()
                End Try

                ' Duplicates are checked against the results checklist itself, because no
                ' placeholder is involved. Null or empty names are skipped.
                For Each values As DataRow In dt.Rows
                    If M_Chk_Containing.Items.Contains(values(0)) Then
                        Continue For
                    Else
                        If values(0) = Nothing Then
                            Continue For
                        Else
                            M_Chk_Containing.Items.Add(values(0))
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf M_Rb_Exp_Ledgers.Checked Then
            Try
                Dim mycon As New OdbcConnection(), dt As New DataTable()
                Try
                    If IntPtr.Size = 4 Then
                        mycon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        mycon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim strcom As String = ""
                ContainsLedger = Trim(M_Txt_Containing.Text)

                If M_Chk_PrimaryGroup.Checked Then
                    Dim SelectedGroupLedger As String = Nothing
                    SelectedGroupLedger = M_Cb_PrimaryGroupList.SelectedItem.ToString()

                    If SelectedGroupLedger = "All" Then
                        ' Same substring search, limited to the expense-ledger table.
                        strcom = "Select $Name as [Name] from LedgerUnderExpensesGroup where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'"
                    Else
                        strcom = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And $_PrimaryGroup = """ & SelectedGroupLedger & """"
                    End If
                Else
                    strcom = "Select $Name as [Name] from LedgerUnderExpensesGroup where $Name Contains '" & ContainsLedger.Replace("'", "''") & "'"
                End If

                mycon.Open()
                Try
                    Dim da As New OdbcDataAdapter(strcom, mycon)
                    da.Fill(dt)
                Finally
                    mycon.Close()
                End Try

                For Each values As DataRow In dt.Rows
                    If M_Chk_Containing.Items.Contains(values(0)) Then
                        Continue For
                    Else
                        If values(0) = Nothing Then
                            Continue For
                        Else
                            M_Chk_Containing.Items.Add(values(0))
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_MonthlyRevenue.Checked Then
            Try
                Dim mycon As New OdbcConnection(), dt As New DataTable()
                Try
                    If IntPtr.Size = 4 Then
                        mycon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        mycon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim strcom As String = ""
                ContainsLedger = Trim(M_Txt_Containing.Text)

                If M_Chk_PrimaryGroup.Checked Then
                    Dim SelectedGroupLedger As String = Nothing
                    SelectedGroupLedger = M_Cb_PrimaryGroupList.SelectedItem.ToString()

                    If SelectedGroupLedger = "All" Then
                        ' The six-group test is in parentheses so the name condition applies to
                        ' every group in the list, not only the last one.
                        strcom = "Select $Name as [Name] from ListofAllLedgers where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains '" & ContainsLedger.Replace("'", "''") & "'"
                    Else
                        strcom = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains '" & ContainsLedger.Replace("'", "''") & "' And $_PrimaryGroup = """ & SelectedGroupLedger & """"
                    End If
                Else
                    strcom = "Select $Name as [Name] from ListofAllLedgers where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains '" & ContainsLedger.Replace("'", "''") & "'"
                End If

                mycon.Open()
                Try
                    Dim da As New OdbcDataAdapter(strcom, mycon)
                    da.Fill(dt)
                Finally
                    mycon.Close()
                End Try

                For Each values As DataRow In dt.Rows
                    If M_Chk_Containing.Items.Contains(values(0)) Then
                        Continue For
                    Else
                        If values(0) = Nothing Then
                            Continue For
                        Else
                            M_Chk_Containing.Items.Add(values(0))
                        End If
                    End If
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' The progress bar was started only after the blank-text check, so it is ended here for
        ' every path that ran a query.
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Shows the category panel and reloads it. LoadCostCategory clears the same lists again and
    ''' rebuilds lst and MySource, so the clears here only empty them before the load starts. The
    ''' other two panels are hidden after the load returns.
    ''' </summary>
    Private Sub CC_Rb_Category_CheckedChanged(sender As Object, e As EventArgs)
        Try
            If CC_Rb_Category.Checked Then
                Grp_Category.Visible = True
                CC_Cbo_LoadGroup.Items.Clear()
                CC_Chk_Grpledger.Items.Clear()
                lst.Clear()
                LoadCostCategory()
                Grp_CostCentre.Visible = False
                Grp_Contains.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The placeholder is added before LoadCostCentre runs, so it sits at index 0 ahead of any
    ''' names the loader adds.
    ''' </summary>
    Private Sub CC_Rb_Centre_CheckedChanged(sender As Object, e As EventArgs)
        Try
            If CC_Rb_Centre.Checked Then
                Grp_CostCentre.Visible = True
                CC_Cbo_LedgerName.Items.Clear()
                CC_Chk_SelectLedger.Items.Clear()
                CC_Cbo_LedgerName.Items.Add("--Please Select Cost Centre--")
                LoadCostCentre()
                Grp_Category.Visible = False
                Grp_Contains.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Bound to Click rather than CheckedChanged, so it runs only when the user clicks. It still
    ''' checks Checked before reloading. The parent combo box and category panel are shown, then
    ''' LoadCostCategoryParent refills the parent list.
    ''' </summary>
    Private Sub Rb_CC_Parent_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_CC_Parent.Click
        Try
            If Rb_CC_Parent.Checked Then
                Cbo_Extract_Parent.Visible = True
                Grp_Category.Visible = True
                CC_Cbo_LoadGroup.Items.Clear()
                CC_Chk_Grpledger.Items.Clear()
                lst.Clear()
                LoadCostCategoryParent()
                Grp_CostCentre.Visible = False
                Grp_Contains.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Switching to the substring search resets the search box and its result list, so results from
    ''' an earlier search do not carry over.
    ''' </summary>
    Private Sub CC_Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles CC_Rb_Containing.Click
        Try
            If CC_Rb_Containing.Checked Then
                Grp_Contains.Visible = True
                CC_Txt_Containing.Text = ""
                CC_Chk_Containing.Items.Clear()
                Grp_Category.Visible = False
                Grp_CostCentre.Visible = False
                EmpRow()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Checks and highlights every checklist entry whose text equals the chosen name. Earlier
    ''' checks are never cleared, so picks made through the combo box add up. When nothing is
    ''' selected, SelectedItem is Nothing and ToString throws, which the empty Catch absorbs,
    ''' leaving the checklist unchanged.
    ''' </summary>
    Private Sub CC_Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs)
        Try
            Dim Item As String = CC_Cbo_LedgerName.SelectedItem.ToString()
            For M As Integer = 0 To CC_Chk_SelectLedger.Items.Count - 1
                Dim CompareString = CC_Chk_SelectLedger.Items(M).ToString()
                If Item = CompareString Then
                    CC_Chk_SelectLedger.SetItemCheckState(M, CheckState.Checked)
                    CC_Chk_SelectLedger.SetSelected(M, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checking the box passes the whole cost-centre checklist to SelectAll, and unchecking it
    ''' passes the list to UnSelectAll.
    ''' </summary>
    Private Sub CC_Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs)
        Try
            If CC_Chk_SelectAll.Checked Then
                SelectAll(CC_Chk_SelectLedger)
            Else
                UnSelectAll(CC_Chk_SelectLedger)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
