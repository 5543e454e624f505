' Drives the ledger-selection part of the monthly tab: the user picks a ledger type (All, Expense
' or Revenue), optionally narrows it by primary group, and then picks ledgers in one of three
' modes: by parent group, by a single exact name, or by a "contains" text search. Each lookup
' opens a fresh ODBC connection, choosing the DSN by process bitness, fills a DataTable, closes
' the connection and appends the distinct non-empty first-column values to a list or combo. The
' handlers share form-level state, among it DB_PriGrp_Status, DB_Ledgers_Status, DB_PriGrp_Name,
' DB_PriGrp_List, Close_LoadingBox, ContainsLedger and FinYearStart/FinYearEnd. Work that queries
' the data source switches off screen updating and alerts in the host Office application and runs
' a progress bar, and both are restored at the end.
Imports Microsoft.Office.Interop
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Microsoft.Office.Core

Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checking the box shows the primary-group combo, refills it, and then clears all three mode
    ''' radios, so the user has to choose a mode again against the new group list. The checkbox
    ''' state is also kept as the string "True" or "False" in DB_PriGrp_Status. Exceptions are
    ''' swallowed.
    ''' </summary>
    Private Sub Chk_PrimaryGroup1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup1.CheckedChanged
        Try
            If Chk_PrimaryGroup1.Checked = True Then
                Cb_PrimaryGroupList1.Visible = True
                Call LoadPrimaryGroup1()
                Rb_Group1.Checked = False
                Rb_Ledger1.Checked = False
                Rb_Mon_Contains.Checked = False
                DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup1.Checked = False Then
                Cb_PrimaryGroupList1.Visible = False
                DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Wired to Click rather than CheckedChanged, so it runs when the user clicks the radio and not
    ''' when code unchecks it elsewhere. DB_Ledgers_Status becomes "All", "Expense" or "Revenue"
    ''' from the ledger-type radios, and it keeps its old value if none of them is checked.
    ''' </summary>
    Private Sub Rb_Group1_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Group1.Click
        If Rb_Group1.Checked = True Then
            Grp_Grouped1.Visible = True
            Cbo_LoadGroup1.Items.Clear()
            If Rb_All_Ledger1.Checked = True Then
                DB_Ledgers_Status = "All"
            ElseIf Rb_Exp_ledger1.Checked = True Then
                DB_Ledgers_Status = "Expense"
            ElseIf Rb_Monthly_Revenue.Checked = True Then
                DB_Ledgers_Status = "Revenue"
            End If
            If Chk_PrimaryGroup1.Checked = True Then
                ' The chosen primary group is captured only when the group filter is on, and
                ' before the dialog opens.
                DB_PriGrp_Name = Cb_PrimaryGroupList1.SelectedItem.ToString
            End If
            ' ShowDialog blocks until the dialog closes. A form shown modally is not disposed when
            ' it closes, hence the explicit Dispose.
            Dim openfrm As New Frm_SelectLedgerBasedOnParent
            openfrm.ShowDialog()
            openfrm.Dispose()

            ' A Close_LoadingBox value of "Close" skips the reload. Any other value loads the
            ' ledgers whose parent is in DB_PriGrp_List.
            If Close_LoadingBox = "Close" Then
            Else
                Call LoadValidLedgerGroup1()
            End If
            ' Only the grouped panel stays visible after this, because the equal and contains
            ' panels are hidden.
            Grp_Equal1.Visible = False
            Grp_Mon_Contains.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The placeholder is added before LoadValidLedger1 appends ledgers, so it sits at index 0 and
    ''' no real ledger takes that slot.
    ''' </summary>
    Private Sub Rb_Ledger1_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger1.Click
        If Rb_Ledger1.Checked = True Then
            Grp_Equal1.Visible = True
            Cbo_LedgerName1.Items.Clear()
            Cbo_LedgerName1.Items.Add("--Please Select Ledger Name--")
            Call LoadValidLedger1()
            Grp_Grouped1.Visible = False
            Grp_Mon_Contains.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Entering contains mode resets the search text and any earlier results before EmpRow runs,
    ''' and hides the other two mode panels.
    ''' </summary>
    Private Sub Rb_Mon_Contains_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Mon_Contains.Click
        If Rb_Mon_Contains.Checked = True Then
            Grp_Mon_Contains.Visible = True
            Txt_Mon_Contains.Text = ""
            Chlb_Conledger1.Items.Clear()
            Grp_Grouped1.Visible = False
            Grp_Equal1.Visible = False
            Call EmpRow()
        End If
    End Sub

    ''' <summary>
    ''' Ticks or unticks every ledger in the grouped checklist through the shared
    ''' SelectAll/UnSelectAll helpers.
    ''' </summary>
    Private Sub Chk_GrpSelectAll1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll1.CheckedChanged
        If Chk_GrpSelectAll1.Checked = True Then
            SelectAll(Chk_Grpledger1)
        Else
            UnSelectAll(Chk_Grpledger1)
        End If
    End Sub

    ''' <summary>
    ''' Empties the grouped checklist. Ledgers loaded by parent group stay there until this runs,
    ''' because LoadValidLedgerGroup1 only appends to it.
    ''' </summary>
    Private Sub Btn_Mon_Par_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Mon_Par_Clear.Click
        Try
            Chk_Grpledger1.Items.Clear()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The drop-down is closed on every key press, not only on Enter.
    ''' </summary>
    Private Sub Cbo_LedgerName1_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName1.KeyDown
        Cbo_LedgerName1.DroppedDown = False
        ' to prevent dropdown on 'Enter'
    End Sub

    ''' <summary>
    ''' Matches the chosen name against the checklist by string text and ticks and highlights every
    ''' entry that is equal. For example, picking "Rent" checks each index i where Items(i).ToString
    ''' is "Rent". When SelectedItem is Nothing, ToString throws and the Catch ignores it, so
    ''' nothing changes.
    ''' </summary>
    Private Sub Cbo_LedgerName1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName1.SelectedIndexChanged
        Try
            Dim LedgerName As String = Cbo_LedgerName1.SelectedItem.ToString
            For i As Integer = 0 To Chk_SelectLedger1.Items.Count - 1
                If LedgerName = Chk_SelectLedger1.Items(i).ToString Then
                    Chk_SelectLedger1.SetItemCheckState(i, System.Windows.Forms.CheckState.Checked)
                    Chk_SelectLedger1.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ticks or unticks every entry of the single-ledger checklist.
    ''' </summary>
    Private Sub Chk_SelectAll1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll1.CheckedChanged
        If Chk_SelectAll1.Checked = True Then
            SelectAll(Chk_SelectLedger1)
        Else
            UnSelectAll(Chk_SelectLedger1)
        End If
    End Sub

    ''' <summary>
    ''' Runs the "contains" search. The trimmed text is passed as the one ? parameter of a Contains
    ''' filter. The ledger-type radio picks the source: ListofAllLedgers for All,
    ''' LedgerUnderExpensesGroup for Expense, and ListofAllLedgers limited to six income/expense
    ''' primary groups for Revenue.
    ''' </summary>
    Private Sub Btn_ShowLedger_Click(sender As Object, e As EventArgs) Handles Btn_ShowLedger.Click
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' A blank or whitespace-only entry ends the progress bar and restores both host settings
        ' before returning, so this early path leaves the application as the normal path does.
        If Trim(Txt_Mon_Contains.Text) = "" Then
            Call EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Else
            Call STartProgressBar()
            ' ContainsLedger keeps the trimmed search text at form level as well as passing it to
            ' the query.
            ContainsLedger = Trim(Txt_Mon_Contains.Text)

            Chlb_Conledger1.Items.Clear()
            If Rb_All_Ledger1.Checked = True Then
                Try
                    Dim Conn As New System.Data.Odbc.OdbcConnection
                    Dim dt As New DataTable
                    Try
                        ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC DSNs
                        ' are registered separately per bitness, so the DSN has to match the
                        ' process. If neither branch runs, Conn has no connection string, Open
                        ' throws, and the outer Catch ends the search with no results.
                        If IntPtr.Size = 4 Then 'IntPt r is resized according to the environment 
                            '32 Bit System
                            Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            '64 bit System
                            Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim sql_S As String = ""
                    If Chk_PrimaryGroup1.Checked = True Then
                        Dim ListV As String = Nothing
                        ' Single quotes are doubled so a group such as Owner's Funds becomes
                        ' 'Owner''s Funds' inside the SQL literal.
                        ListV = Cb_PrimaryGroupList1.SelectedItem.ToString.Replace("'", "''")
                        ' The "All" entry of the group combo means no primary-group condition is
                        ' added.
                        If ListV = "All" Then
                            sql_S = "Select $Name as [Name] from ListofAllLedgers where $Name Contains ?"
                        Else
                            sql_S = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains ? And $_PrimaryGroup = '" & ListV & "'"
                        End If
                    Else
                        sql_S = "Select $Name as [Name] from ListofAllLedgers where $Name Contains ?"
                    End If
                    ' The Finally closes the connection even when Fill throws. The exception still
                    ' reaches the outer Catch, and the result list then stays empty.
                    Conn.Open()
                    Try
                        Dim SelectCommand As New System.Data.Odbc.OdbcDataAdapter(sql_S, Conn)
                        ' ODBC binds ? placeholders by position, not by name, so "Name" is only a
                        ' label and the single value fills the single ?.
                        SelectCommand.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                        SelectCommand.Fill(dt)
                    Finally
                        Conn.Close()
                    End Try
                    ' Names already in the list are skipped, so duplicate rows show once. Empty
                    ' strings are skipped too, because in VB an empty string compares equal to
                    ' Nothing.
                    For Each r As DataRow In dt.Rows
                        If Chlb_Conledger1.Items.Contains(r.Item(0)) Then
                        ElseIf r.Item(0) = Nothing Then
                        Else
                            Chlb_Conledger1.Items.Add(r.Item(0))
                        End If
                    Next
                Catch ex As Exception

                End Try
            ElseIf Rb_Exp_ledger1.Checked = True Then
                ' Same steps as the All branch, but the names come from LedgerUnderExpensesGroup.
                Try
                    Dim Conn As New System.Data.Odbc.OdbcConnection
                    Dim dt As New DataTable
                    Try
                        If IntPtr.Size = 4 Then 'IntPt r is resized according to the environment 
                            '32 Bit System
                            Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            '64 bit System
                            Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim sql_S As String = ""
                    If Chk_PrimaryGroup1.Checked = True Then
                        Dim ListV As String = Nothing
                        ListV = Cb_PrimaryGroupList1.SelectedItem.ToString.Replace("'", "''")
                        If ListV = "All" Then
                            sql_S = "Select $Name as [Name] from LedgerUnderExpensesGroup where $Name Contains ?"
                        Else
                            sql_S = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $Name Contains ? And $_PrimaryGroup = '" & ListV & "'"
                        End If
                    Else
                        sql_S = "Select $Name as [Name] from LedgerUnderExpensesGroup where $Name Contains ?"
                    End If
                    Conn.Open()
                    Try
                        Dim SelectCommand As New System.Data.Odbc.OdbcDataAdapter(sql_S, Conn)
                        SelectCommand.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                        SelectCommand.Fill(dt)
                    Finally
                        Conn.Close()
                    End Try
                    For Each r As DataRow In dt.Rows
                        If Chlb_Conledger1.Items.Contains(r.Item(0)) Then
                        ElseIf r.Item(0) = Nothing Then
                        Else
                            Chlb_Conledger1.Items.Add(r.Item(0))
                        End If
                    Next
                Catch ex As Exception

                End Try
            ElseIf Rb_Monthly_Revenue.Checked = True Then
                ' Revenue limits the search to six primary groups. When a specific group is
                ' chosen, that six-group list is replaced by the single group condition. For
                ' example, choosing Sales Accounts gives "$Name Contains ? And $_PrimaryGroup =
                ' 'Sales Accounts'".
                Try
                    Dim Conn As New System.Data.Odbc.OdbcConnection
                    Dim dt As New DataTable
                    Try
                        If IntPtr.Size = 4 Then 'IntPt r is resized according to the environment 
                            '32 Bit System
                            Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        ElseIf IntPtr.Size = 8 Then
                            '64 bit System
                            Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                        End If
                    Catch ex As Exception
                    End Try
                    Dim sql_S As String = ""
                    If Chk_PrimaryGroup1.Checked = True Then
                        Dim ListV As String = Nothing
                        ListV = Cb_PrimaryGroupList1.SelectedItem.ToString.Replace("'", "''")
                        If ListV = "All" Then
                            sql_S = "Select $Name as [Name] from ListofAllLedgers where " &
                       "($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')" &
                       " And $Name Contains ?"
                        Else
                            sql_S = "Select $Name as [Name] from ListofAllLedgers Where $Name Contains ? And $_PrimaryGroup = '" & ListV & "'"
                        End If
                    Else
                        sql_S = "Select $Name as [Name] from ListofAllLedgers where " &
                       "($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')" &
                       " And $Name Contains ?"
                    End If
                    Conn.Open()
                    Try
                        Dim SelectCommand As New System.Data.Odbc.OdbcDataAdapter(sql_S, Conn)
                        SelectCommand.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                        SelectCommand.Fill(dt)
                    Finally
                        Conn.Close()
                    End Try
                    For Each r As DataRow In dt.Rows
                        If Chlb_Conledger1.Items.Contains(r.Item(0)) Then
                        ElseIf r.Item(0) = Nothing Then
                        Else
                            Chlb_Conledger1.Items.Add(r.Item(0))
                        End If
                    Next

                Catch ex As Exception

                End Try
            End If
            ' Reached on every non-blank search, including one whose query failed, so the progress
            ' bar and host settings are always restored here.
            Call EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If

    End Sub

    ''' <summary>
    ''' Ticks or unticks every ledger found by the contains search.
    ''' </summary>
    Private Sub Chk_MCon_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_MCon_SelectAll.CheckedChanged
        If Chk_MCon_SelectAll.Checked = True Then
            SelectAll(Chlb_Conledger1)
        Else
            UnSelectAll(Chlb_Conledger1)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the primary-group combo with two fixed entries, the placeholder at index 0 and
    ''' "All" at index 1, followed by the distinct primary groups that have any non-zero opening
    ''' balance, this-year balance, cash inflow or cash outflow. Which collection is queried follows
    ''' the ledger-type radio, in the same way as the contains search.
    ''' </summary>
    Private Sub LoadPrimaryGroup1()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Call STartProgressBar()
        Cb_PrimaryGroupList1.Items.Clear()
        ' lst2 and MySource2 are cleared along with the combo so that repeated loads do not pile
        ' up autocomplete entries.
        lst2.Clear()
        MySource2.Clear()
        Cb_PrimaryGroupList1.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList1.Items.Add("All")
        If Rb_All_Ledger1.Checked = True Then
            Try
                Dim Conn As New System.Data.Odbc.OdbcConnection
                Dim dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then 'IntPt r is resized according to the environment 
                        '32 Bit System
                        Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        '64 bit System
                        Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim sql_S As String = ""
                ' A row qualifies if any one of the four figures is non-zero, so groups with no
                ' balance and no movement are left out.
                sql_S = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Conn.Open()
                Try
                    Dim SelectCommand As New System.Data.Odbc.OdbcDataAdapter(sql_S, Conn)
                    SelectCommand.Fill(dt)
                Finally
                    Conn.Close()
                End Try
                ' Items.Contains removes duplicates, so a primary group shared by many rows is
                ' listed once. Only fetched names go into lst2, which means the two fixed entries
                ' are never offered by autocomplete.
                For Each r As DataRow In dt.Rows
                    If Cb_PrimaryGroupList1.Items.Contains(r.Item(0)) Then
                    ElseIf r.Item(0) = Nothing Then
                    Else
                        Cb_PrimaryGroupList1.Items.Add(r.Item(0))
                        lst2.Add(r.Item(0))
                    End If
                Next
                Try
                    ' SuggestAppend with a custom source makes typing in the combo suggest and
                    ' complete only from the fetched group names.
                    MySource2.AddRange(lst2.ToArray)
                    Cb_PrimaryGroupList1.AutoCompleteCustomSource = MySource2
                    Cb_PrimaryGroupList1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                ' Index 0 puts the placeholder back in view after each load.
                Cb_PrimaryGroupList1.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf Rb_Exp_ledger1.Checked = True Then
            Try
                Dim Conn As New System.Data.Odbc.OdbcConnection
                Dim dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then 'IntPt r is resized according to the environment 
                        '32 Bit System
                        Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        '64 bit System
                        Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim sql_S As String = ""
                ' The Expense source uses the same four-figure filter but reads from
                ' LedgerUnderExpensesGroup.
                sql_S = "Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Conn.Open()
                Try
                    Dim SelectCommand As New System.Data.Odbc.OdbcDataAdapter(sql_S, Conn)
                    SelectCommand.Fill(dt)
                Finally
                    Conn.Close()
                End Try
                For Each r As DataRow In dt.Rows
                    If Cb_PrimaryGroupList1.Items.Contains(r.Item(0)) Then
                    ElseIf r.Item(0) = Nothing Then
                    Else
                        Cb_PrimaryGroupList1.Items.Add(r.Item(0))
                        lst2.Add(r.Item(0))
                    End If
                Next
                Try
                    MySource2.AddRange(lst2.ToArray)
                    Cb_PrimaryGroupList1.AutoCompleteCustomSource = MySource2
                    Cb_PrimaryGroupList1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cb_PrimaryGroupList1.SelectedIndex = 0
            Catch ex As Exception
            End Try
        ElseIf Rb_Monthly_Revenue.Checked = True Then
            Try
                Dim Conn As New System.Data.Odbc.OdbcConnection
                Dim dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then 'IntPt r is resized according to the environment 
                        '32 Bit System
                        Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        '64 bit System
                        Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim sql_S As String = ""
                ' The parentheses keep the six-group Or list and the four-figure Or list as
                ' separate conditions joined by And. Without them, mixing And and Or would change
                ' which rows match.
                sql_S = "Select $_PrimaryGroup From ListofAllLedgers Where " & _
                    "($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')" &
                    " And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                Conn.Open()
                Try
                    Dim SelectCommand As New System.Data.Odbc.OdbcDataAdapter(sql_S, Conn)
                    SelectCommand.Fill(dt)
                Finally
                    Conn.Close()
                End Try
                For Each r As DataRow In dt.Rows
                    If Cb_PrimaryGroupList1.Items.Contains(r.Item(0)) Then
                    ElseIf r.Item(0) = Nothing Then
                    Else
                        Cb_PrimaryGroupList1.Items.Add(r.Item(0))
                        lst2.Add(r.Item(0))
                    End If
                Next
                Try
                    MySource2.AddRange(lst2.ToArray)
                    Cb_PrimaryGroupList1.AutoCompleteCustomSource = MySource2
                    Cb_PrimaryGroupList1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cb_PrimaryGroupList1.SelectedIndex = 0
            Catch ex As Exception

            End Try
        End If
        ' If no ledger-type radio is checked, or a branch failed before setting the index, nothing
        ' is selected yet. Index 0 always exists because the two fixed entries are added before
        ' any branch runs.
        If Cb_PrimaryGroupList1.SelectedIndex < 0 Then Cb_PrimaryGroupList1.SelectedIndex = 0
        Call EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    ''' <summary>
    ''' Loads the ledgers whose direct parent is any group in DB_PriGrp_List into the grouped
    ''' checklist. The financial year is validated first, and FinYearStart/FinYearEnd are taken from
    ''' it.
    ''' </summary>
    Private Sub LoadValidLedgerGroup1()
        Call STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' FinYearStart is assigned before the numeric check, so it holds the raw text even when
        ' validation fails.
        FinYearStart = CStr(Txt_FinYear.Text)
        If Not IsNumeric(Txt_FinYear.Text) Then
            Call EndProgressBar()
            MessageBox.Show("Please enter financial year", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End If
        ' In VB, adding 1 to the text converts it to a number, so "2023" gives a FinYearEnd of
        ' "2024".
        FinYearEnd = CStr(Txt_FinYear.Text + 1)
        Dim TotalSh1 As String = ""
        ' This adds one $Parent clause per entry of DB_PriGrp_List, so a ledger matches if its
        ' direct parent is any chosen group. Single quotes in the entries are doubled.
        For i As Integer = 0 To DB_PriGrp_List.Count - 1
            Dim SelectedGroupLedger As String = Nothing
            SelectedGroupLedger = DB_PriGrp_List.Item(i).ToString.Replace("'", "''")
            TotalSh1 = TotalSh1 & "$Parent = '" & SelectedGroupLedger & "' Or "
        Next
        ' The loop leaves a trailing " Or ". Trimming space, then "r", then "O", then space
        ' removes exactly that, because the text before it ends with a quote. For example,
        ' "$Parent = 'A' Or $Parent = 'B' Or " becomes "$Parent = 'A' Or $Parent = 'B'".
        TotalSh1 = TotalSh1.TrimEnd(" ")
        TotalSh1 = TotalSh1.TrimEnd("r")
        TotalSh1 = TotalSh1.TrimEnd("O")
        TotalSh1 = TotalSh1.TrimEnd(" ")
        Try
            Dim Conn As New System.Data.Odbc.OdbcConnection
            Dim dt As New DataTable
            Try
                If IntPtr.Size = 4 Then 'IntPt r is resized according to the environment 
                    '32 Bit System
                    Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    '64 bit System
                    Conn = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim sql_S As String = ""
            ' The built clause is the whole Where condition, with one $Parent test per chosen
            ' group.
            sql_S = "Select $Name as [Name] from ListofAllLedgers Where " & TotalSh1 & ""
            Conn.Open()
            Try
                Dim SelectCommand As New System.Data.Odbc.OdbcDataAdapter(sql_S, Conn)
                SelectCommand.Fill(dt)
            Finally
                Conn.Close()
            End Try
            ' The checklist is not cleared here, so earlier names stay and only names that are new
            ' to the list are added. The same new names are appended to lst.
            For Each r As DataRow In dt.Rows
                If Chk_Grpledger1.Items.Contains(r.Item(0)) Then
                ElseIf r.Item(0) = Nothing Then
                Else
                    Chk_Grpledger1.Items.Add(r.Item(0))
                    lst.Add(r.Item(0))
                End If
            Next
            Try
                ' MySource grows by the names in lst on each load. A failure here is ignored, so
                ' the checklist still keeps its entries.
                MySource.AddRange(lst.ToArray)
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        ' Runs after both a successful load and a swallowed failure, restoring the progress bar
        ' and the host settings.
        Call EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
