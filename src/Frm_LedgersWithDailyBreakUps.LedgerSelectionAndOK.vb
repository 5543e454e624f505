' Fills a form's ledger pickers by querying the local ODBC accounting source, then runs a daily
' break-up extraction for each ledger the user ticks. The optional primary group filter limits the
' other lists. Three radio modes pick the source list: by parent (filled from the shared
' DB_PriGrp_List after a parent-selection dialog), by exact ledger, or by a name fragment. Each
' query opens a fresh connection, fills a DataTable and adds distinct non-empty names.
' Btn_OK_Click checks the dates and selection, then sets the shared Selected_Item and calls
' LedgersWithDailyBreakUps once per checked ledger.
Imports System.Data.Odbc
Imports System.IO.Directory
Partial Public Class Frm_LedgersWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------Reports--------------------------------------------------------------------
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        ' DB_PriGrp_Status is kept as the strings "True"/"False" rather than a Boolean, so other
        ' code must compare text. Exceptions are swallowed, so a failed group load leaves the
        ' checkbox state as set.
        Try
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Enabled = True
                Call LoadPrimaryGroup()
                ' Clearing all three modes makes the user choose a mode again once the group
                ' filter changes.
                Rb_Parent.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Enabled = False
                DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any failure, including a connection that cannot open, is shown in a message box. The
    ''' progress bar is still closed afterwards because EndProgressBar sits outside the Try.
    ''' </summary>
    Private Sub LoadPrimaryGroup()
        Cb_PrimaryGroupList.Items.Clear()
        Call STartProgressBar()
        Try
            Dim CN As OdbcConnection = New OdbcConnection()
            Dim DTlist As DataTable = New DataTable()
            Dim strSql As String
            Try
                ' The DSN is chosen by process bitness: 4-byte pointers use the 32-bit DSN and
                ' 8-byte pointers the 64-bit one. On any other size CN keeps no connection string
                ' and Open throws into the outer Catch.
                If (IntPtr.Size = 4) Then
                    CN = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    CN = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            strSql = ""
            ' Only groups with a nonzero value in at least one of the four balance or flow fields
            ' contribute a primary group. Many groups share one, so duplicates are removed below.
            strSql = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
            CN.Open()
            Try
                Dim sda As New OdbcDataAdapter(strSql, CN)
                ' Finally closes the connection even when Fill throws; the exception still reaches
                ' the outer Catch.
                sda.Fill(DTlist)
            Finally
                CN.Close()
            End Try
            ' Items.Contains drops repeated names and keeps the first-seen order. Rows whose first
            ' column equals Nothing are skipped.
            For Each row As DataRow In DTlist.Rows
                If Cb_PrimaryGroupList.Items.Contains(row(0)) Then
                Else
                    If row(0) = Nothing Then
                    Else
                        Cb_PrimaryGroupList.Items.Add(row(0))
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Call EndProgressBar()
    End Sub

    ''' <summary>
    ''' Any list built under the previous primary group is discarded, so ledgers from another group
    ''' cannot stay ticked.
    ''' </summary>
    Private Sub Cb_PrimaryGroupList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_PrimaryGroupList.SelectedIndexChanged
        Rb_Parent.Checked = False
        Rb_Ledger.Checked = False
        Rb_Containing.Checked = False
        Chk_Grpledger.Items.Clear()
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        Chk_Containing.Items.Clear()
    End Sub

    ''' <summary>
    ''' Wired to Click rather than CheckedChanged, so it runs on each click of the parent option
    ''' even if it was already selected.
    ''' </summary>
    Private Sub Rb_Parent_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Parent.Click
        If Rb_Parent.Checked = True Then
            Grp_Grouped.Visible = True
            Chk_Grpledger.Items.Clear()
            DB_Ledgers_Status = "All"

            ' With the group filter on, a selection is required first. The radio is unchecked on
            ' refusal so the user can click it again.
            If Chk_PrimaryGroup.Checked Then
                If Cb_PrimaryGroupList.SelectedItem Is Nothing Then
                    MessageBox.Show("Please select primary group.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Rb_Parent.Checked = False
                    Exit Sub
                End If
                ' DB_PriGrp_Name is set before the dialog opens, so it must be assigned here,
                ' ahead of ShowDialog.
                DB_PriGrp_Name = Cb_PrimaryGroupList.SelectedItem.ToString
            Else
                DB_PriGrp_Name = Nothing
            End If

            Dim SLBOFF As Frm_SelectLedgerBasedOnParent = New Frm_SelectLedgerBasedOnParent
            SLBOFF.ShowDialog()
            SLBOFF.Dispose()
            ' Close_LoadingBox equal to "Close" means the dialog was dismissed, so the ledger list
            ' is left empty.
            If Close_LoadingBox = "Close" Then
            Else
                Call LoadValidLedgerGroup()
            End If
            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
            Call EndProgressBar()
        End If
    End Sub

    ''' <summary>
    ''' The WHERE clause is built by joining one $Parent test per entry of DB_PriGrp_List with Or.
    ''' Single quotes in names are doubled so they stay inside the string literal.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        Dim strsql As String = Nothing
        For x = 0 To DB_PriGrp_List.Count - 1
            Dim Parent As String = Nothing
            Parent = DB_PriGrp_List(x).ToString
            strsql = (strsql & "$Parent = '" & Replace(Parent, "'", "''") & "' Or ")
        Next
        ' These four trims strip the trailing " Or ". For parents A and B the text "$Parent = 'A'
        ' Or $Parent = 'B' Or " becomes "...'B' Or", then "...'B' O", then "...'B' ", then ends at
        ' "...'B'".
        strsql = strsql.TrimEnd(" ")
        strsql = strsql.TrimEnd("r")
        strsql = strsql.TrimEnd("O")
        strsql = strsql.TrimEnd(" ")
        Chk_Grpledger.Items.Clear()

        Call STartProgressBar()
        Try
            Dim CN As OdbcConnection = New OdbcConnection()
            Dim DTlist As DataTable = New DataTable()
            Dim strSql1 As String
            Try
                If (IntPtr.Size = 4) Then
                    CN = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    CN = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            strSql1 = ""
            strSql1 = "Select $Name As [Name] From ListofAllLedgers Where " + strsql & ""
            CN.Open()
            Try
                Dim sda As New OdbcDataAdapter(strSql1, CN)
                sda.Fill(DTlist)
            Finally
                CN.Close()
            End Try
            ' Errors in this method are swallowed, so a failed query just leaves Chk_Grpledger
            ' empty.
            For Each row As DataRow In DTlist.Rows
                If Chk_Grpledger.Items.Contains(row(0)) Then
                Else
                    If row(0) = Nothing Then
                    Else
                        Chk_Grpledger.Items.Add(row(0))
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Call EndProgressBar()
    End Sub

    ''' <summary>
    ''' Ticking or unticking the box checks or unchecks every item in the parent-based list through
    ''' the shared helpers.
    ''' </summary>
    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked = True Then
            Call SelectAll(Chk_Grpledger)
        ElseIf Chk_GrpSelectAll.Checked = False Then
            Call UnSelectAll(Chk_Grpledger)
        End If
    End Sub

    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked Then
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            ' The placeholder keeps index 0 meaningful; LoadValidLedger clears the box and adds it
            ' again itself.
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")

            Call LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Three views are filled from one query: the check list, the combo box and the autocomplete
    ''' source. lst and MySource are cleared first so each reload starts empty.
    ''' </summary>
    Public Sub LoadValidLedger()
        lst.Clear()
        MySource.Clear()
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        Call STartProgressBar()
        Try
            Dim CN As OdbcConnection = New OdbcConnection()
            Dim DTlist As DataTable = New DataTable()
            Dim strSql As String
            Try
                If (IntPtr.Size = 4) Then
                    CN = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    CN = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            strSql = ""
            If Chk_PrimaryGroup.Checked = True Then
                Dim PrimaryGroup As String = Nothing
                ' SelectedItem.ToString throws when the filter is on but no group is chosen. The
                ' outer Catch then ends the load with only the placeholder present.
                PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString
                ' "All" is treated like the filter being off: it uses the same nonzero-balance
                ' condition instead of a group match.
                If PrimaryGroup = "All" Then
                    strSql = "Select $Name As [Name] From ListofAllLedgers  Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Else
                    strSql = "Select $Name As [Name] From  ListofAllLedgers  Where $_PrimaryGroup = '" & Replace(PrimaryGroup, "'", "''") & "'"
                End If
            Else
                strSql = "Select $Name As [Name] From ListofAllLedgers  Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
            End If

            CN.Open()
            Try
                Dim sda As New OdbcDataAdapter(strSql, CN)
                sda.Fill(DTlist)
            Finally
                CN.Close()
            End Try
            For Each row As DataRow In DTlist.Rows
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                Else
                    If row(0) = Nothing Then
                    Else
                        Chk_SelectLedger.Items.Add(row(0))
                        Cbo_LedgerName.Items.Add(row(0))
                        lst.Add(row(0))
                    End If
                End If
            Next
            Try
                ' The autocomplete list is rebuilt from lst so typed suggestions match exactly the
                ' names in the check list.
                MySource.AddRange(lst.ToArray)
                Cbo_LedgerName.AutoCompleteCustomSource() = MySource
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try
            ' Selecting the placeholder raises SelectedIndexChanged. That handler ticks nothing
            ' because no ledger carries the placeholder text.
            Cbo_LedgerName.SelectedIndex = 0
        Catch ex As Exception

        End Try
        Call EndProgressBar()
    End Sub

    ''' <summary>
    ''' Picking a name ticks and highlights the matching check-list item but never unticks others,
    ''' so successive picks add up. A null selection throws and is ignored.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            Dim Ledger As String = Cbo_LedgerName.SelectedItem.ToString
            For i As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                If Ledger = Chk_SelectLedger.Items(i).ToString Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ticking or unticking the box checks or unchecks every item in the exact-ledger list through
    ''' the shared helpers.
    ''' </summary>
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            Call SelectAll(Chk_SelectLedger)
        ElseIf Chk_SelectAll.Checked = False Then
            Call UnSelectAll(Chk_SelectLedger)
        End If
    End Sub

    ''' <summary>
    ''' Entering the containing mode resets the search text and results, so stale matches cannot be
    ''' submitted.
    ''' </summary>
    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.CheckedChanged
        If Rb_Containing.Checked Then
            Grp_Containing.Visible = True
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()
            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False
        End If
    End Sub

    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        ' The emptiness check trims Txt_Containing, so whitespace alone counts as empty.
        If Trim(Txt_Containing.Text) = "" Then
            Call EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Chk_Containing.Items.Clear()
        Call STartProgressBar()
        Try
            Dim CN As OdbcConnection = New OdbcConnection()
            Dim DTlist As DataTable = New DataTable()
            Dim strSql As String
            Try
                If (IntPtr.Size = 4) Then
                    CN = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    CN = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            strSql = ""
            If Chk_PrimaryGroup.Checked = True Then
                Dim PrimaryGroup As String = Nothing
                PrimaryGroup = Cb_PrimaryGroupList.SelectedItem.ToString
                If PrimaryGroup = "All" Then
                    ' The match text comes from ContainsLedger with single quotes doubled. The
                    ' primary group condition is added with And only when a specific group other
                    ' than "All" is chosen.
                    strSql = "Select $Name As [Name] From ListofAllLedgers Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "'"
                Else
                    strSql = "Select $Name As [Name] From ListofAllLedgers Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "' And $_PrimaryGroup = '" & Replace(PrimaryGroup, "'", "''") & "'"
                End If

            Else
                strSql = "Select $Name As [Name] From ListofAllLedgers Where $Name Contains '" & Replace(ContainsLedger, "'", "''") & "'"
            End If

            CN.Open()
            Try
                Dim sda As New OdbcDataAdapter(strSql, CN)
                sda.Fill(DTlist)
            Finally
                CN.Close()
            End Try
            For Each row As DataRow In DTlist.Rows
                If Chk_Containing.Items.Contains(row(0)) Then
                Else
                    If row(0) = Nothing Then
                    Else
                        Chk_Containing.Items.Add(row(0))

                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        Call EndProgressBar()
    End Sub

    ''' <summary>
    ''' Ticking or unticking the box checks or unchecks every item in the search-result list through
    ''' the shared helpers.
    ''' </summary>
    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            Call SelectAll(Chk_Containing)
        ElseIf Chk_Con_SelectAll.Checked = False Then
            Call UnSelectAll(Chk_Containing)
        End If
    End Sub

    ''' <summary>
    ''' Host alerts and screen updating are turned off for the whole run. Finally restores them on
    ''' every path, including the Exit Sub validations.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
            ' Only the date parts are compared, so equal start and end days pass. For example, 5
            ' March to 5 March is accepted and 6 March to 5 March is refused.
            If Dtp_StartDate.Value.Date > Dtp_EndDate.Value.Date Then
                MessageBox.Show("Check the Start and End Period Dates.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Only the active mode's list is checked, so ticked items in hidden lists do not
            ' satisfy or affect the run.
            If Rb_Parent.Checked = True Then
                If Chk_Grpledger.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one ledger to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf Rb_Ledger.Checked = True Then
                If Chk_SelectLedger.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one ledger to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            ElseIf Rb_Containing.Checked = True Then
                If Chk_Containing.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one ledger to perform this function.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If


            ' Each checked ledger is passed through the shared Selected_Item field, so it must be
            ' set before each LedgersWithDailyBreakUps call. Ledgers run one at a time in
            ' CheckedItems order.
            If Rb_Parent.Checked = True Then
                For x = 0 To Chk_Grpledger.CheckedItems.Count - 1
                    Selected_Item = Chk_Grpledger.CheckedItems(x).ToString
                    WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    Call LedgersWithDailyBreakUps()
                    Call EndProgressBar()
                Next
            ElseIf Rb_Ledger.Checked = True Then
                For x = 0 To Chk_SelectLedger.CheckedItems.Count - 1
                    Selected_Item = Chk_SelectLedger.CheckedItems(x).ToString
                    WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    Call LedgersWithDailyBreakUps()
                    Call EndProgressBar()
                Next
            ElseIf Rb_Containing.Checked = True Then
                For x = 0 To Chk_Containing.CheckedItems.Count - 1
                    Selected_Item = Chk_Containing.CheckedItems(x).ToString
                    WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Daily BreakUp Transactions...Please wait.")
                    Call LedgersWithDailyBreakUps()
                    Call EndProgressBar()
                Next
            End If
            ' Index sheet errors are swallowed so that they cannot stop the form from closing
            ' after the extraction.
            Try
                If Chk_IndexSheet.Checked = True Then
                    Call IndexSheet()
                End If
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' An extraction error skips the remaining ledgers and the index sheet, but the form
            ' still closes below.
            Call EndProgressBar()
        Finally
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
        ' Reached only after the Try finishes. The validation Exit Subs return earlier, which
        ' leaves the form open for correction.
        Me.Close()
        Call EndProgressBar()
    End Sub

End Class
