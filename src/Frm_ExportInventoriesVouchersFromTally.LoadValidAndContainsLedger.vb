' Fills the form's ledger pickers from a local ODBC accounting data source, and deletes blank rows
' from the active Excel sheet. LoadValidLedger and LoadContainsLedger each pick one of three
' radio-button scopes: all ledgers, the expense-group collection, or six revenue and expense
' primary groups. The choice can be narrowed by the group in Cb_PrimaryGroupList, and each method
' runs one query and adds the distinct non-blank names to list controls. Both turn off Excel
' screen updating and alerts and start a progress bar before querying, then turn them back on at
' the end. Each scope's work sits in its own Try, so a failed query drops the rest of that branch
' but not this restore.
Imports System.Data.OleDb
Imports System.Data.Odbc
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds Chk_SelectLedger, Cbo_LedgerName, lst and MySource from scratch on each call, so
    ''' calling it again after the scope or group changes replaces the lists rather than appending.
    ''' When no scope radio button is checked, the combo is left holding only the placeholder.
    ''' </summary>
    Sub LoadValidLedger()
        Call STartProgressBar()
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With

        ' Clearing all four collections together keeps the checklist, the combo and the
        ' autocomplete source in step. The placeholder added next then sits at index 0, ahead of
        ' every ledger name.
        Me.Cbo_LedgerName.Items.Clear()
        Me.Chk_SelectLedger.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Me.Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim Ledger_Odbc_Connection As New OdbcConnection
                Dim Ledger_Data_Table As New DataTable
                Try
                    ' A 32-bit process (pointer size 4) and a 64-bit one (size 8) each use the DSN
                    ' for their own bitness. For any other size the connection keeps no connection
                    ' string, so Open below throws and the outer Catch ends the branch.
                    If IntPtr.Size = 4 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim Ledger_Sql_Command_String As String = ""
                ' With the checkbox clear, or with "All" chosen, a ledger is listed only if at
                ' least one of its opening balance, this year's balance, cash inflow or cash
                ' outflow is nonzero.
                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroup As String = Nothing
                    ' SelectedItem is read only when the checkbox is ticked. If no group is
                    ' selected, ToString throws and the outer Catch ends the branch with only the
                    ' placeholder in the combo.
                    PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                    If PrimaryGroup = "All" Then
                        Ledger_Sql_Command_String = ("Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0")
                    Else
                        ' A specific group replaces the balance test entirely. A ledger in that
                        ' group with all four values zero is listed here, but the same ledger is
                        ' dropped under "All".
                        Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = '" & PrimaryGroup & "'"
                    End If
                Else
                    Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If

                ' Open comes after the query text is built. The Finally closes the connection even
                ' when Fill fails, and the filled DataTable is read after closing because it holds
                ' its own rows.
                Ledger_Odbc_Connection.Open()
                Try
                    Dim Ledger_Run_Odbc_Data_Adapter As New OdbcDataAdapter(Ledger_Sql_Command_String, Ledger_Odbc_Connection)
                    Ledger_Run_Odbc_Data_Adapter.Fill(Ledger_Data_Table)
                Finally
                    Ledger_Odbc_Connection.Close()
                End Try

                ' The duplicate check runs against the combo's items, so a name returned twice by
                ' the query is added once to all three lists, keeping them the same length and
                ' order.
                For Each row As DataRow In Ledger_Data_Table.Rows
                    If Cbo_LedgerName.Items.Contains(row(0)) Then
                    Else
                        ' A name equal to Nothing, such as an empty string, is added to none of
                        ' the lists.
                        If row(0) = Nothing Then
                        Else
                            Me.Chk_SelectLedger.Items.Add(row(0))
                            Me.Cbo_LedgerName.Items.Add(row(0))
                            lst.Add(row(0))
                        End If
                    End If
                Next


                Try
                    ' lst holds exactly the names added above, so the autocomplete suggestions
                    ' match the dropdown minus the placeholder. A failure here is swallowed so the
                    ' placeholder still gets selected below.
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try

                ' Showing the placeholder at index 0 happens only when the query and the loop
                ' completed without throwing.
                Me.Cbo_LedgerName.SelectedIndex = 0
            Catch ex2 As Exception
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            ' Same flow as the first branch, but it reads the LedgerUnderExpensesGroup collection
            ' with the same balance and group filters.
            Try
                Dim Ledger_Odbc_Connection As New OdbcConnection
                Dim Ledger_Data_Table As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim Ledger_Sql_Command_String As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroup As String = Nothing
                    PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                    If PrimaryGroup = "All" Then
                        Ledger_Sql_Command_String = ("Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0")
                    Else
                        Ledger_Sql_Command_String = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = '" & PrimaryGroup & "'"
                    End If
                Else
                    Ledger_Sql_Command_String = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If

                Ledger_Odbc_Connection.Open()
                Try
                    Dim Ledger_Run_Odbc_Data_Adapter As New OdbcDataAdapter(Ledger_Sql_Command_String, Ledger_Odbc_Connection)
                    Ledger_Run_Odbc_Data_Adapter.Fill(Ledger_Data_Table)
                Finally
                    Ledger_Odbc_Connection.Close()
                End Try

                For Each row As DataRow In Ledger_Data_Table.Rows
                    If Cbo_LedgerName.Items.Contains(row(0)) Then
                    Else
                        If row(0) = Nothing Then
                        Else
                            Me.Chk_SelectLedger.Items.Add(row(0))
                            Me.Cbo_LedgerName.Items.Add(row(0))
                            lst.Add(row(0))
                        End If
                    End If
                Next

                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try

                Me.Cbo_LedgerName.SelectedIndex = 0
            Catch ex2 As Exception
            End Try
        ElseIf Rb_Ext_Revenue.Checked = True Then
            ' Same flow against ListofAllLedgers, limited to the six income, expense, purchase and
            ' sales primary groups.
            Try
                Dim Ledger_Odbc_Connection As New OdbcConnection
                Dim Ledger_Data_Table As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim Ledger_Sql_Command_String As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroup As String = Nothing
                    PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                    If PrimaryGroup = "All" Then
                        ' The parentheses make both the group list and the balance test required.
                        ' For example, a Sales Accounts ledger whose four values are all zero is
                        ' excluded.
                        Ledger_Sql_Command_String = ("Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)")
                    Else
                        ' A specific group drops both the six-group restriction and the balance
                        ' test, so a group outside the six is still queried as chosen.
                        Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = '" & PrimaryGroup & "'"
                    End If
                Else
                    Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                End If

                Ledger_Odbc_Connection.Open()
                Try
                    Dim Ledger_Run_Odbc_Data_Adapter As New OdbcDataAdapter(Ledger_Sql_Command_String, Ledger_Odbc_Connection)
                    Ledger_Run_Odbc_Data_Adapter.Fill(Ledger_Data_Table)
                Finally
                    Ledger_Odbc_Connection.Close()
                End Try

                For Each row As DataRow In Ledger_Data_Table.Rows
                    If Cbo_LedgerName.Items.Contains(row(0)) Then
                    Else
                        If row(0) = Nothing Then
                        Else
                            Me.Chk_SelectLedger.Items.Add(row(0))
                            Me.Cbo_LedgerName.Items.Add(row(0))
                            lst.Add(row(0))
                        End If
                    End If
                Next
                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                ' As in the other branches, this is reached only when nothing above it in the
                ' branch threw.
                Me.Cbo_LedgerName.SelectedIndex = 0
            Catch ex2 As Exception
            End Try
        End If

        ' Reached after every branch, including one whose Catch swallowed an error, so Excel's
        ' screen updating and alerts are switched back on.
        Call EndProgressBar()
        With Globals.ThisAddIn.Application
            .DisplayAlerts = True
            .ScreenUpdating = True
        End With
    End Sub
    ''' <summary>
    ''' Fills only Chk_Containing, with ledgers whose name contains the trimmed search text, and
    ''' leaves the combo box, lst and MySource untouched. Unlike LoadValidLedger, it applies no
    ''' balance test in any scope.
    ''' </summary>
    Private Sub LoadContainsLedger()
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With


        ' Blank input after Trim returns before any list is cleared, so Chk_Containing keeps its
        ' previous results. The progress bar is never started on this path.
        If Trim(Txt_Containing.Text) = "" Then
            Call EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            With Globals.ThisAddIn.Application
                .ScreenUpdating = True
                .DisplayAlerts = True
            End With
            Exit Sub
        Else
            Call STartProgressBar()
            ' ContainsLedger keeps the trimmed text and is the value bound to the ? in each query
            ' below. For example, "  Cash " is searched as "Cash".
            ContainsLedger = Trim(Txt_Containing.Text)
        End If

        ' Cleared after validation, so a failed query leaves the list empty rather than showing
        ' results from an earlier search.
        Chk_Containing.Items.Clear()

        If Rb_All_Ledgers.Checked = True Then
            Try
                Dim Ledger_Odbc_Connection As New OdbcConnection
                Dim Ledger_Data_Table As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim Ledger_Sql_Command_String As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroup As String = Nothing
                    PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                    If PrimaryGroup = "All" Then
                        ' With "All", only the name filter applies.
                        Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers where $Name Contains ?"
                    Else
                        ' Only the name test uses a parameter, and the group name is joined into
                        ' the text. Each variant therefore has exactly one ? for the single
                        ' parameter added below.
                        Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains ? And $_PrimaryGroup = '" & PrimaryGroup & "'"
                    End If
                Else
                    Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers where $Name Contains ?"
                End If

                Ledger_Odbc_Connection.Open()
                Try
                    Dim Ledger_Run_Odbc_Data_Adapter As New OdbcDataAdapter(Ledger_Sql_Command_String, Ledger_Odbc_Connection)
                    ' ODBC parameters bind by position, so the "Name" label has no effect; the
                    ' value fills the only ?.
                    Ledger_Run_Odbc_Data_Adapter.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                    Ledger_Run_Odbc_Data_Adapter.Fill(Ledger_Data_Table)
                Finally
                    Ledger_Odbc_Connection.Close()
                End Try

                For Each row As DataRow In Ledger_Data_Table.Rows
                    ' Duplicates are checked against Chk_Containing alone, which was cleared
                    ' above, so each matching name appears once.
                    If Chk_Containing.Items.Contains(row(0)) Then
                    Else
                        If row(0) = Nothing Then
                        Else
                            Me.Chk_Containing.Items.Add(row(0))
                        End If
                    End If
                Next

            Catch ex2 As Exception
            End Try
        ElseIf Rb_Exp_Ledgers.Checked = True Then
            ' Same name search over LedgerUnderExpensesGroup, again with an optional group filter.
            Try
                Dim Ledger_Odbc_Connection As New OdbcConnection
                Dim Ledger_Data_Table As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim Ledger_Sql_Command_String As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroup As String = Nothing
                    PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                    If PrimaryGroup = "All" Then
                        Ledger_Sql_Command_String = "Select $Name as [Name] from LedgerUnderExpensesGroup where $Name Contains ?"
                    Else
                        Ledger_Sql_Command_String = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains ? And $_PrimaryGroup = '" & PrimaryGroup & "'"
                    End If
                Else
                    Ledger_Sql_Command_String = "Select $Name as [Name] from LedgerUnderExpensesGroup where $Name Contains ?"
                End If

                Ledger_Odbc_Connection.Open()
                Try
                    Dim Ledger_Run_Odbc_Data_Adapter As New OdbcDataAdapter(Ledger_Sql_Command_String, Ledger_Odbc_Connection)
                    Ledger_Run_Odbc_Data_Adapter.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                    Ledger_Run_Odbc_Data_Adapter.Fill(Ledger_Data_Table)
                Finally
                    Ledger_Odbc_Connection.Close()
                End Try

                For Each row As DataRow In Ledger_Data_Table.Rows
                    If Chk_Containing.Items.Contains(row(0)) Then
                    Else
                        If row(0) = Nothing Then
                        Else
                            Me.Chk_Containing.Items.Add(row(0))
                        End If
                    End If
                Next

            Catch ex2 As Exception
            End Try
        ElseIf Rb_Ext_Revenue.Checked = True Then
            Try
                Dim Ledger_Odbc_Connection As New OdbcConnection
                Dim Ledger_Data_Table As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Ledger_Odbc_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim Ledger_Sql_Command_String As String = ""
                If Chk_PrimaryGroup.Checked = True Then
                    Dim PrimaryGroup As String = Nothing
                    PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString()
                    If PrimaryGroup = "All" Then
                        ' Keeps the six-group restriction from LoadValidLedger but not its balance
                        ' test, so zero-balance ledgers in those groups can match.
                        Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains ?"
                    Else
                        Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains ? And $_PrimaryGroup = '" & PrimaryGroup & "'"
                    End If
                Else
                    Ledger_Sql_Command_String = "Select $Name as [Name] from ListofAllLedgers where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $Name Contains ?"
                End If

                Ledger_Odbc_Connection.Open()
                Try
                    Dim Ledger_Run_Odbc_Data_Adapter As New OdbcDataAdapter(Ledger_Sql_Command_String, Ledger_Odbc_Connection)
                    Ledger_Run_Odbc_Data_Adapter.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                    Ledger_Run_Odbc_Data_Adapter.Fill(Ledger_Data_Table)
                Finally
                    Ledger_Odbc_Connection.Close()
                End Try

                For Each row As DataRow In Ledger_Data_Table.Rows
                    If Chk_Containing.Items.Contains(row(0)) Then
                    Else
                        If row(0) = Nothing Then
                        Else
                            Me.Chk_Containing.Items.Add(row(0))
                        End If
                    End If
                Next

            Catch ex2 As Exception
            End Try
        End If

        ' Runs after any branch, even one that failed, so screen updating and alerts are restored
        ' whenever a search was attempted.
        Call EndProgressBar()
        With Globals.ThisAddIn.Application
            .ScreenUpdating = True
            .DisplayAlerts = True
        End With
    End Sub
    ''' <summary>
    ''' Deletes every completely blank row of the active sheet, checking up to the last row of its
    ''' used range. EndPrb runs whether the loop finishes or fails.
    ''' </summary>
    Private Sub EmpRow()
        Try
            ' The last used row is the used range's first row plus its row count minus one. For
            ' example, a used range starting at row 3 with 10 rows ends at row 12.
            Dim lastrow As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            ' The loop walks upward because deleting a row shifts the rows below it up. A downward
            ' loop would skip the row that moves into the deleted slot. The loop also checks rows
            ' above the used range, down to row 1.
            For iRow As Long = lastrow To 1 Step -1
                Dim wsf As Microsoft.Office.Interop.Excel.WorksheetFunction = Globals.ThisAddIn.Application.WorksheetFunction

                ' CountA returns zero only when no cell in the row holds any content. A row with
                ' formatting alone still counts as blank and is deleted.
                If wsf.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(iRow)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(iRow).entirerow.delete
                End If
            Next
            ' The pair leaves alerts switched on when the loop completes.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Call EndPrb()
        Catch ex As Exception
            ' If any sheet call fails, rows already deleted stay deleted and the rows above the
            ' failure point are not checked.
            Call EndPrb()
        End Try

    End Sub
End Class
