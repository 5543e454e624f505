' Loads the choices for a columnar purchase register. On load the form reads the active financial
' year bounds and ticks the primary-group option, which fills the primary-group combo from the
' ODBC source and preselects Purchase Accounts. Ledger lists are then filled by LoadValidLedger
' (one selected group, or all groups) or by LoadValidLedgerGroup (every group in DB_PriGrp_List).
' Both write the same names into the ledger combo and the ledger checklist, and picking a name in
' the combo ticks its checklist entry. Each loader suspends host screen updating and alerts and
' shows a progress bar while the query runs.
Imports System.Data.Odbc
Partial Public Class Frm_PurchaseRegisters_Columnar
    Inherits System.Windows.Forms.Form

    'Form Load
    Private Sub Frm_PurchaseRegisters_Columnar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The two QuickTip values differ only in the spacing around the hyphen, chosen by
        ' TCAAT_Pro_SelectState.
        If TCAAT_Pro_SelectState = True Then
            QuickTip = "Purchase-Columnar"
        Else
            QuickTip = "Purchase - Columnar"
        End If

        'Getting Active Financial Start Date
        Try
            ' Failures from either financial-year lookup are swallowed, so the form still opens
            ' and goes on to load groups.
            Call GettingActiveFinYearStart()
        Catch ex As Exception

        End Try

        'Getting Active Financial End Date
        Try
            Call GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try
        ' Setting the box raises CheckedChanged only if it was not already ticked, and that
        ' handler is what loads the primary groups.
        Chk_PrimaryGroup.Checked = True

    End Sub

    'Primary Group Checked Change
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Visible = True
                ' LoadPrimaryGroup ends by selecting the placeholder, so the preselection of
                ' Purchase Accounts must come after it.
                Call LoadPrimaryGroup()
                Cb_PrimaryGroupList.SelectedItem = "Purchase Accounts"
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    'Primary Group Selection Change
    Private Sub Cb_PrimaryGroupList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_PrimaryGroupList.SelectedIndexChanged
        ' The placeholder is selected at the end of every primary-group load, and exiting here
        ' keeps that programmatic selection from clearing the ledger lists.
        If Cb_PrimaryGroupList.SelectedItem.ToString = "--Please Select Pri.Group--" Then
            Exit Sub
        Else

            ' Ledgers from an earlier group are dropped before a new load. Checking Rb_Ledger
            ' raises its CheckedChanged event only when it was not already checked.
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()

            Rb_Ledger.Checked = True
        End If

    End Sub

    'Keydown Selection Freeze Into Click Ledger Name
    Private Sub Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        ' Closing the drop-down on every key press makes typed text go through the autocomplete
        ' source rather than an open list.
        Cbo_LedgerName.DroppedDown = False
    End Sub

    'Ledger Name Selected Index change to check the matching ledger in the checklist
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Dim lname As String
        Try
            ' This throws when nothing is selected, and the empty Catch turns that into no action.
            lname = Cbo_LedgerName.SelectedItem.ToString


            ' Every checklist entry with the same text is ticked and selected. Entries already
            ' ticked stay ticked, so picks accumulate. The placeholder matches nothing, since the
            ' loaders never add it to the checklist.
            For tt As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                If lname = Chk_SelectLedger.Items(tt).ToString Then
                    Chk_SelectLedger.SetItemCheckState(tt, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(tt, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    'Slect All Checked Change
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        Else
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub

    'Loading Pri. Group Based On The DataBase Connection
    Private Sub LoadPrimaryGroup()
        ' The host flags are restored at the end of the method, after the outer Catch, which never
        ' rethrows.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        'Start Progessbar
        STartProgressBar()

        ' The group combo, list and autocomplete source are all rebuilt from scratch, so repeated
        ' loads do not stack duplicates. The placeholder and All sit at indices 0 and 1 and are
        ' kept out of the autocomplete source.
        Cb_PrimaryGroupList.Items.Clear()

        lst.Clear()
        MySource.Clear()
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")
        Try
            'Declaration.
            Dim Conn As New OdbcConnection
            Dim dt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. ODBC data sources
                ' are registered separately per bitness, so each branch picks the DSN built for
                ' that bitness.
                If IntPtr.Size = 4 Then
                    'Opening 32 Bit Connetion
                    Conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    'Opening 64 bit Connection
                    Conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim gg1 As String = ""
            ' Only groups with a nonzero opening balance, current-year balance, cash inflow or
            ' cash outflow are returned, so inactive groups never appear.
            gg1 = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
            Try
                ' The Finally closes the connection even when Open or Fill fails. The exception
                ' still reaches the outer Catch and is shown to the user.
                Conn.Open()
                Dim da As New OdbcDataAdapter(gg1, Conn)
                da.Fill(dt)
            Finally
                Conn.Close()
                Conn.Dispose()
            End Try


            For Each dr As DataRow In dt.Rows
                ' Duplicates are skipped by checking the combo itself. Entries equal to Nothing
                ' are skipped too, and since an empty string compares equal to Nothing in VB,
                ' blank names are dropped.
                If Cb_PrimaryGroupList.Items.Contains(dr(0)) Then
                ElseIf dr(0) = Nothing Then
                Else
                    Cb_PrimaryGroupList.Items.Add(dr(0))
                    lst.Add(dr(0))
                End If

            Next
            Try
                MySource.AddRange(lst.ToArray)
                Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource
                Cb_PrimaryGroupList.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
                Cb_PrimaryGroupList.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try
            ' Selecting index 0 raises SelectedIndexChanged with the placeholder, which that
            ' handler ignores.
            Cb_PrimaryGroupList.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show("Unable to load primary groups: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        'Close Progessbar
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    'Loading Valid Ledger Into The CheckList
    Public Sub LoadValidLedger()
        'Start Progessbar
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()

        lst1.Clear()
        MySource1.Clear()
        ' Index 0 of the ledger combo is the placeholder, so a ledger's combo index is one more
        ' than its checklist index.
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        Try
            'Declaration.
            Dim Conn As New OdbcConnection
            Dim dt As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    'Opening 32 Bit Connetion
                    Conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    'Opening 64 bit Connection
                    Conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim gg1 As String = ""
            ' The query is built only while the primary-group option is ticked. A selected name of
            ' All widens it to every ledger with a nonzero balance or cash flow.
            If Chk_PrimaryGroup.Checked = True Then
                Dim pg As String = Nothing
                pg = Cb_PrimaryGroupList.SelectedItem.ToString

                If pg = "All" Then
                    gg1 = "Select $Name as [Name] From  ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Else
                    ' Single quotes are doubled so the name stays one literal: Traveller's
                    ' Expenses becomes 'Traveller''s Expenses'.
                    gg1 = "Select $Name as [Name] From  ListofAllLedgers Where $_PrimaryGroup = '" & pg.Replace("'", "''") & "'"
                End If
            End If

            Try
                Conn.Open()
                Dim da As New OdbcDataAdapter(gg1, Conn)
                da.Fill(dt)
            Finally
                Conn.Close()
                Conn.Dispose()
            End Try


            For Each dr As DataRow In dt.Rows
                If Cbo_LedgerName.Items.Contains(dr(0)) Then
                ElseIf dr(0) = Nothing Then
                Else
                    ' Any ledger whose name contains Profit & Loss A/c is left out of both lists
                    ' and the autocomplete source.
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    End If
                    Chk_SelectLedger.Items.Add(dr(0))
                    Cbo_LedgerName.Items.Add(dr(0))
                    lst1.Add(dr(0))
                End If

            Next
            Try
                MySource1.AddRange(lst1.ToArray)
                Cbo_LedgerName.AutoCompleteCustomSource = MySource1
                Cbo_LedgerName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try

            ' The placeholder matches no checklist entry, so the combo's change handler ticks
            ' nothing.
            Cbo_LedgerName.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show("Unable to load ledgers: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        'Close Progessbar
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub LoadValidLedgerGroup()
        ' With no groups in DB_PriGrp_List there is nothing to query. The progress bar is ended
        ' before leaving, and the current ledger lists are left untouched.
        If DB_PriGrp_List.Count = 0 Then
            EndProgressBar()
            Exit Sub
        End If

        'Start Progessbar
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()

        lst1.Clear()
        MySource1.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

        Dim PriGrpStr As String = Nothing

        For k As Integer = 0 To DB_PriGrp_List.Count - 1
            Dim pgg As String = Nothing

            pgg = DB_PriGrp_List(k).ToString

            ' Each group adds one $Parent test followed by " Or ". With the groups Purchase
            ' Accounts and Direct Expenses, the string becomes $Parent = 'Purchase Accounts' Or
            ' $Parent = 'Direct Expenses' Or (with a trailing space).
            PriGrpStr = PriGrpStr & "$Parent = " & "'" & pgg.Replace("'", "''") & "'" & " Or "
        Next

        ' The four trims strip the trailing space, r, O and space in that order, which removes the
        ' final " Or ". The quote closing the last name stops the trimming, so the example ends at
        ' 'Direct Expenses'.
        PriGrpStr = PriGrpStr.TrimEnd(" ")
        PriGrpStr = PriGrpStr.TrimEnd("r")
        PriGrpStr = PriGrpStr.TrimEnd("O")
        PriGrpStr = PriGrpStr.TrimEnd(" ")

        Try
            'Declaration.
            Dim Conn As New OdbcConnection
            Dim dt As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    'Opening 32 Bit Connetion
                    Conn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    'Opening 64 bit Connection
                    Conn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim gg1 As String = ""
            ' Ledgers are matched by their direct parent group. The same duplicate, blank and
            ' Profit & Loss filters as in LoadValidLedger apply to the rows below.
            gg1 = "Select $Name as [Name] from ListofAllLedgers Where " & PriGrpStr & ""

            Try
                Conn.Open()
                Dim da As New OdbcDataAdapter(gg1, Conn)
                da.Fill(dt)
            Finally
                Conn.Close()
                Conn.Dispose()
            End Try


            For Each dr As DataRow In dt.Rows
                If Cbo_LedgerName.Items.Contains(dr(0)) Then
                ElseIf dr(0) = Nothing Then
                Else
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    End If
                    Chk_SelectLedger.Items.Add(dr(0))
                    Cbo_LedgerName.Items.Add(dr(0))
                    lst1.Add(dr(0))
                End If

            Next
            Try
                MySource1.AddRange(lst1.ToArray)
                Cbo_LedgerName.AutoCompleteCustomSource = MySource1
                Cbo_LedgerName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
            Catch ex As Exception
            End Try
            Cbo_LedgerName.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show("Unable to load ledgers: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        'Close Progessbar
        EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
