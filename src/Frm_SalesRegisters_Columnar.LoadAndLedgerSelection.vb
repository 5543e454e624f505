' Loads a Tally company's primary groups and ledgers over ODBC into combo boxes and a checked
' list, so the user can pick ledgers for a columnar sales register. On load the form reads the
' active financial year bounds and ticks the primary-group box, which fills the group combo and
' preselects "Sales Accounts". Choosing a real group clears both ledger lists and checks
' Rb_Ledger. The ledger lists are refilled either by LoadValidLedger from the chosen group or by
' LoadValidLedgerGroup from DB_PriGrp_List. Group names are kept in lst/MySource and ledger names
' in lst1/MySource1, and the host Office application's screen updating and alerts are switched off
' while a list loads.
Imports System.Data
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Text.RegularExpressions

Partial Public Class Frm_SalesRegisters_Columnar
    Inherits System.Windows.Forms.Form

    Private Sub Frm_SalesRegisters_Columnar_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Only the spacing of the QuickTip text depends on TCAAT_Pro_SelectState.
        If TCAAT_Pro_SelectState = True Then
            QuickTip = "Sales-Columnar"
        Else
            QuickTip = "Sales - Columnar"
        End If
        ' Failures in the year lookups are swallowed, so the form still opens with whatever year
        ' values were already held.
        Try
            '' Getting selected financial year starting
            Call GettingActiveFinYearStart()
        Catch ex As Exception

        End Try
        Try
            '' Getting selected financial year end
            Call GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try
        ' Setting Checked raises CheckedChanged only when the value actually changes, so this
        ' loads groups only if the box starts unchecked.
        Chk_PrimaryGroup.Checked = True
    End Sub
    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            ' Each tick rebuilds the group list from Tally. Preselecting "Sales Accounts" raises
            ' SelectedIndexChanged, which clears the ledger lists.
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Visible = True
                Call LoadPrimaryGroup()
                Cb_PrimaryGroupList.SelectedItem = "Sales Accounts"
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Visible = False
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub Cb_PrimaryGroupList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cb_PrimaryGroupList.SelectedIndexChanged
        ' The placeholder at index 0 leaves the ledger lists alone, so the reset to index 0 at the
        ' end of LoadPrimaryGroup clears nothing.
        If (Cb_PrimaryGroupList.SelectedItem.ToString = "--Please Select Pri.Group--") Then
        Else
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            Rb_Ledger.Checked = True
        End If
    End Sub
    Private Sub Cbo_LedgerName_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName.KeyDown
        ' Any key press closes the drop-down, so typed text is matched by the autocomplete source
        ' rather than the open list.
        Cbo_LedgerName.DroppedDown = False
    End Sub

    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            ' Matching is exact string equality. The placeholder matches nothing, and an empty
            ' selection throws into the silent Catch. Earlier ticks are never cleared, so picking
            ' several ledgers in turn builds up the checked set.
            Dim itmm As String = Cbo_LedgerName.SelectedItem.ToString
            For i = 0 To Chk_SelectLedger.Items.Count - 1
                If itmm = Chk_SelectLedger.Items(i).ToString Then
                    Chk_SelectLedger.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(i, True)
                End If

            Next

        Catch ex As Exception

        End Try


    End Sub
    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            Call GlobalVariable1.SelectAll(Chk_SelectLedger)
        Else
            Call GlobalVariable1.UnSelectAll(Chk_SelectLedger)
        End If
    End Sub
    Private Sub LoadPrimaryGroup()
        ' These flags are restored at the end even after a query error, because the outer Catch
        ' only shows a message and then falls through.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Call GlobalVariable1.STartProgressBar()
        Cb_PrimaryGroupList.Items.Clear()
        lst.Clear()
        MySource.Clear()
        ' The two fixed entries take indices 0 and 1, ahead of every queried group.
        Cb_PrimaryGroupList.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList.Items.Add("All")
        Try
            Dim OdbcCon As New OdbcConnection
            Dim DataSet As DataTable = New DataTable()
            Try
                ' Pointer size picks the 32-bit or 64-bit DSN; both point to the local Tally ODBC
                ' server on port 9000.
                If IntPtr.Size = 4 Then
                    OdbcCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    OdbcCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim strsql As String = ""
            strsql = ""
            ' Only groups with a nonzero opening or current balance or any cash flow are returned,
            ' so idle groups are not offered.
            strsql = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"

            Try
                ' Finally disposes the connection whether or not Fill succeeds. A failure then
                ' goes to the outer Catch, which skips filling the list.
                OdbcCon.Open()
                ' Create OdbcDataAdapter. 
                Dim DataAdapter As New OdbcDataAdapter(strsql, OdbcCon)
                ' Fill the DataTable. 
                DataAdapter.Fill(DataSet)
            Finally
                OdbcCon.Dispose()
            End Try
            ' Get every DataRow in DataTable. 
            Dim Row As DataRow
            For Each Row In DataSet.Rows
                ' GoTo 2 jumps to Next and acts as a continue. Rows "Sales Accounts", "Sales
                ' Accounts" and "" add a single item, because duplicates and values equal to
                ' Nothing, such as empty strings, are skipped.
                If Cb_PrimaryGroupList.Items.Contains(Row(0)) Then
                    GoTo 2
                End If
                If Row(0) = Nothing Then
                    GoTo 2
                End If
                Cb_PrimaryGroupList.Items.Add(Row(0))
                lst.Add(Row(0))
2:
            Next
            Try
                ' lst holds only queried names, so autocomplete never suggests "All" or the
                ' placeholder. Clearing lst and MySource at the start keeps reloads from piling
                ' up.
                MySource.AddRange(lst.ToArray)
                Cb_PrimaryGroupList.AutoCompleteCustomSource = MySource
                Cb_PrimaryGroupList.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cb_PrimaryGroupList.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try
            Cb_PrimaryGroupList.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Call GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    ''' <summary>
    ''' Public, unlike the other loaders, and it builds its query from the current group selection.
    ''' </summary>
    Public Sub LoadValidLedger()
        Call GlobalVariable1.STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        lst1.Clear()
        MySource1.Clear()

        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        Try
            Dim OdbcCon As New OdbcConnection
            Dim DataSet As DataTable = New DataTable()
            Try
                If IntPtr.Size = 4 Then
                    OdbcCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    OdbcCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim strsql As String = ""
            strsql = ""
            ' "All" uses the same nonzero filter as the group query. A named group returns every
            ' ledger under that primary group whatever its balance, and quotes are doubled so that
            ' "Debtor's" becomes 'Debtor''s'.
            If Chk_PrimaryGroup.Checked = True Then
                Dim str1 As String = Nothing
                str1 = Cb_PrimaryGroupList.SelectedItem.ToString
                If str1 = "All" Then
                    strsql = "Select $Name as [Name] From  ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Else
                    strsql = "Select $Name as [Name] From  ListofAllLedgers Where $_PrimaryGroup = '" & str1.Replace("'", "''") & "'"
                End If
            End If
            Try
                OdbcCon.Open()
                ' Create OdbcDataAdapter. 
                Dim DataAdapter As New OdbcDataAdapter(strsql, OdbcCon)
                ' Fill the DataTable. 
                DataAdapter.Fill(DataSet)
            Finally
                OdbcCon.Dispose()
            End Try
            ' Get every DataRow in DataTable. 
            Dim Row As DataRow
            For Each Row In DataSet.Rows
                If Cbo_LedgerName.Items.Contains(Row(0)) Then
                    GoTo 2
                End If
                If Row(0) = Nothing Then
                    GoTo 2
                End If
                ' Ledgers whose name contains "Profit & Loss A/c" are left out by substring match.
                If Row(0).ToString.Contains("Profit & Loss A/c") Then
                    GoTo 2
                End If
                ' Both lists get each name in the same order, so a ledger's combo index is its
                ' checked-list index plus one, because of the placeholder.
                Chk_SelectLedger.Items.Add(Row(0))
                Cbo_LedgerName.Items.Add(Row(0))
                lst1.Add(Row(0))
2:
            Next
            Try
                MySource1.AddRange(lst1.ToArray)
                Cbo_LedgerName.AutoCompleteCustomSource = MySource1
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try
            Cbo_LedgerName.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        Call GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub LoadValidLedgerGroup()
        ' With an empty list the progress bar is only ended, and the ledger lists keep their
        ' current contents.
        If DB_PriGrp_List.Count = 0 Then
            Call GlobalVariable1.EndProgressBar()
        Else
            Call GlobalVariable1.STartProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            lst1.Clear()
            MySource1.Clear()

            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            Dim strRep As String
            Dim strRep1 As String = Nothing
            For ii As Integer = 0 To DB_PriGrp_List.Count - 1
                strRep = Nothing
                strRep = DB_PriGrp_List(ii).ToString
                ' Builds an OR chain of immediate-parent conditions with quotes doubled, which
                ' leaves a trailing " Or ".
                strRep1 = strRep1 & "$Parent = '" & strRep.Replace("'", "''") & "' Or "
            Next
            ' The four trims strip that tail one character class at a time. With groups A and B,
            ' "$Parent = 'A' Or $Parent = 'B' Or " becomes "$Parent = 'A' Or $Parent = 'B'". The
            ' closing quote stops TrimEnd from eating any further characters.
            strRep1 = strRep1.TrimEnd(" ")
            strRep1 = strRep1.TrimEnd("r")
            strRep1 = strRep1.TrimEnd("O")
            strRep1 = strRep1.TrimEnd(" ")

            Try
                Dim OdbcCon As New OdbcConnection
                Dim DataSet As DataTable = New DataTable()
                Try
                    If IntPtr.Size = 4 Then
                        OdbcCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        OdbcCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try
                Dim strsql As String = ""
                strsql = ""
                ' $Parent matches only the direct parent group, unlike $_PrimaryGroup in
                ' LoadValidLedger, and no balance filter is applied.
                strsql = "Select $Name as [Name] from ListofAllLedgers Where " & strRep1 & ""
                Try
                    OdbcCon.Open()
                    ' Create OdbcDataAdapter. 
                    Dim DataAdapter As New OdbcDataAdapter(strsql, OdbcCon)
                    ' Fill the DataTable. 
                    DataAdapter.Fill(DataSet)
                Finally
                    OdbcCon.Dispose()
                End Try
                ' Get every DataRow in DataTable. 
                Dim Row As DataRow
                ' Same rules as LoadValidLedger: duplicates, values equal to Nothing and Profit &
                ' Loss ledgers are skipped, and the two lists stay aligned.
                For Each Row In DataSet.Rows
                    If Cbo_LedgerName.Items.Contains(Row(0)) Then
                        GoTo 2
                    End If
                    If Row(0) = Nothing Then
                        GoTo 2
                    End If
                    If Row(0).ToString.Contains("Profit & Loss A/c") Then
                        GoTo 2
                    End If
                    Chk_SelectLedger.Items.Add(Row(0))
                    Cbo_LedgerName.Items.Add(Row(0))
                    lst1.Add(Row(0))
2:
                Next
                Try
                    MySource1.AddRange(lst1.ToArray)
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource1
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                Cbo_LedgerName.SelectedIndex = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' Restored even after a failed query, because the Catch above falls through to here.
            Call GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub

End Class
