' Lets the user pick ledgers either from a full list or by a fragment of their name, reading
' ledger names over ODBC into checked lists. Choosing the Ledger mode loads every qualifying name
' into both Cbo_LedgerName and Chk_SelectLedger, and picking a name in the combo box ticks the
' matching entry in the list. Choosing the Containing mode only resets its controls, and the query
' runs when Btn_LoadLedger is clicked. Both modes follow the primary-group filter set by
' Chk_PrimaryGroup and Cb_PrimaryGroupList, where the item "All" gives the same query as having no
' group filter.
Imports System.Security.Cryptography
Imports System.Data.Odbc
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.IO.Directory
Imports System.Data.SqlClient
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Data.OleDb
Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With the group filter on and the placeholder still selected, the message is shown and
    ''' nothing loads, but Rb_Ledger stays checked.
    ''' </summary>
    Private Sub Rb_Ledger_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledger.CheckedChanged
        If Rb_Ledger.Checked = True Then
            If Chk_PrimaryGroup.Checked = True Then
                If Cb_PrimaryGroupList.SelectedItem.ToString() = "Please Select PrimaryGroup" Then
                    MessageBox.Show("Please Select Primary Group", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            Grp_Equal.Visible = True
            Cbo_LedgerName.Items.Clear()
            Chk_SelectLedger.Items.Clear()
            Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
            ' LoadValidLedger clears both lists again and re-adds the placeholder, so the combo
            ' box ends up holding it only once.
            LoadValidLedger()
            Grp_Grouped.Visible = False
            Grp_Containing.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the ledger names for the Ledger mode. It clears lst and MySource first, so the combo
    ''' box suggestions hold only names from this load.
    ''' </summary>
    Public Sub LoadValidLedger()
        lst.Clear()
        MySource.Clear()
        Cbo_LedgerName.Items.Clear()
        Chk_SelectLedger.Items.Clear()
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")
        STartProgressBar()
        Try
            Dim MyOdbcConnection As OdbcConnection = New OdbcConnection
            Dim dt As DataTable = New DataTable
            Try
                If IntPtr.Size = 4 Then
                    MyOdbcConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;" +
                    "SERVER={(local)}")
                Else
                    If IntPtr.Size = 8 Then
                        MyOdbcConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;" +
                        "SERVER={(local)}")
                    End If
                End If
            Catch ex As Exception
            End Try
            Dim strSql As String = ""

            If Chk_PrimaryGroup.Checked = True Then
                Dim PrimaryGroupValue As String = Nothing
                ' Single quotes are doubled before the name is placed in a quoted literal; for
                ' example, Debtor's becomes 'Debtor''s'. The comparison with "All" runs on this
                ' doubled text, which makes no difference for a value with no quote.
                PrimaryGroupValue = Cb_PrimaryGroupList.SelectedItem.ToString().Replace("'", "''")
                ' The "All" query keeps only ledgers with a balance or a cash flow other than
                ' zero. The query for one named group has no such filter, so that group's
                ' zero-balance ledgers are listed too.
                If PrimaryGroupValue = "All" Then
                    strSql = "Select $Name As [Name] From ListofAllLedgers  " &
                             "Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Else
                    strSql = "Select $Name As [Name] From  ListofAllLedgers  Where $_PrimaryGroup = '" & PrimaryGroupValue & "'"
                End If
            Else
                strSql = "Select $Name As [Name] From ListofAllLedgers  " &
                             "Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
            End If

            MyOdbcConnection.Open()
            Try
                Dim da As OdbcDataAdapter = New OdbcDataAdapter(strSql, MyOdbcConnection)
                da.Fill(dt)
            Finally
                MyOdbcConnection.Close()
            End Try
            ' Duplicates are checked against Chk_SelectLedger alone, and each new name goes into
            ' all three collections together. This keeps them in step: item i of Chk_SelectLedger
            ' is item i+1 of Cbo_LedgerName, because the placeholder sits at index 0.
            For Each r As DataRow In dt.Rows
                If Chk_SelectLedger.Items.Contains(r(0)) Then
                    Continue For
                Else
                    If r(0) = Nothing Then
                        Continue For
                    Else
                        Chk_SelectLedger.Items.Add(r(0))
                        Cbo_LedgerName.Items.Add(r(0))
                        lst.Add((r(0)))
                    End If
                End If

            Next
            Try
                ' Suggestions are set up only after the loop, from the names collected in lst. A
                ' failure here is ignored, and the combo box is still usable without suggestions.
                MySource.AddRange(lst.ToArray)
                Cbo_LedgerName.AutoCompleteCustomSource = MySource
                Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource
            Catch ex As Exception

            End Try
            ' Selecting the placeholder raises SelectedIndexChanged. The handler ticks nothing
            ' unless a ledger has exactly the placeholder text.
            Cbo_LedgerName.SelectedIndex = 0
        Catch ex As Exception
            MessageBox.Show("Unable to load ledgers: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Picking a name ticks and highlights the entry with exactly the same text, using a
    ''' case-sensitive match. Earlier ticks are kept, so choosing names one after another builds up
    ''' a selection. If nothing is selected, ToString throws and the empty Catch ignores it.
    ''' </summary>
    Private Sub Cbo_LedgerName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName.SelectedIndexChanged
        Try
            Dim Value As String = Cbo_LedgerName.SelectedItem.ToString()
            For index As Integer = 0 To Chk_SelectLedger.Items.Count - 1
                If Value = Chk_SelectLedger.Items(index).ToString() Then
                    Chk_SelectLedger.SetItemCheckState(index, CheckState.Checked)
                    Chk_SelectLedger.SetSelected(index, True)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Chk_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll.CheckedChanged
        If Chk_SelectAll.Checked = True Then
            SelectAll(Chk_SelectLedger)
        ElseIf Chk_SelectAll.Checked = False Then
            UnSelectAll(Chk_SelectLedger)
        End If
    End Sub
    ''' <summary>
    ''' Only resets the Containing controls and hides the other two modes. No ledgers are loaded
    ''' until Btn_LoadLedger is clicked.
    ''' </summary>
    Private Sub Rb_Containing_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Containing.CheckedChanged
        If Rb_Containing.Checked = True Then
            If Chk_PrimaryGroup.Checked = True Then
                If Cb_PrimaryGroupList.SelectedItem.ToString() = "Please Select PrimaryGroup" Then
                    MessageBox.Show("Please Select Primary Group", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            End If
            Grp_Containing.Visible = True
            Txt_Containing.Text = ""
            Chk_Containing.Items.Clear()
            Grp_Grouped.Visible = False
            Grp_Equal.Visible = False
        End If
    End Sub

    Private Sub Btn_LoadLedger_Click(sender As Object, e As EventArgs) Handles Btn_LoadLedger.Click
        ' Trim makes text made only of spaces count as empty, so no query is sent for it.
        If Trim(Txt_Containing.Text) = "" Then
            EndProgressBar()
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Chk_Containing.Items.Clear()
        STartProgressBar()
        Try
            Dim MyOdbcConnection As OdbcConnection = New OdbcConnection
            Dim dt As DataTable = New DataTable
            Try
                If IntPtr.Size = 4 Then
                    MyOdbcConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;" +
                    "SERVER={(local)}")
                Else
                    If IntPtr.Size = 8 Then
                        MyOdbcConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;" +
                        "SERVER={(local)}")
                    End If
                End If
            Catch ex As Exception
            End Try

            Dim strSql As String = ""
            ' The trimmed fragment is also stored in the form-level ContainsLedger field.
            ContainsLedger = Trim(Txt_Containing.Text)
            If Chk_PrimaryGroup.Checked = True Then
                Dim PrimaryGroupValue As String = Nothing
                PrimaryGroupValue = Cb_PrimaryGroupList.SelectedItem.ToString().Replace("'", "''")
                If PrimaryGroupValue = "All" Then
                    ' Only the name fragment is passed as a parameter. The group name is joined
                    ' into the text with doubled quotes. Unlike LoadValidLedger, no balance filter
                    ' is applied, so zero-balance ledgers that contain the fragment also match.
                    strSql = "Select $Name As [Name] From ListofAllLedgers Where $Name Contains ?"
                Else

                    strSql = "Select $Name As [Name] From ListofAllLedgers Where $Name Contains ? And $_PrimaryGroup = '" & PrimaryGroupValue & "'"
                End If
            Else
                strSql = "Select $Name As [Name] From ListofAllLedgers Where $Name Contains ?"
            End If

            MyOdbcConnection.Open()
            Try
                Dim da As OdbcDataAdapter = New OdbcDataAdapter(strSql, MyOdbcConnection)
                ' ODBC binds each ? by its position, not by its name, so this single value fills
                ' the single ? in whichever query was chosen.
                da.SelectCommand.Parameters.AddWithValue("Name", ContainsLedger)
                da.Fill(dt)
            Finally
                MyOdbcConnection.Close()
            End Try
            ' The result replaces the list's contents and does not add to them, because the list
            ' was cleared before the query. Repeated names and rows whose value equals Nothing are
            ' skipped.
            For Each r As DataRow In dt.Rows
                If Chk_Containing.Items.Contains(r(0)) Then
                    Continue For
                Else
                    If r(0) = Nothing Then
                        Continue For
                    Else
                        Chk_Containing.Items.Add(r(0))
                    End If
                End If

            Next

        Catch ex As Exception
            MessageBox.Show("Unable to load ledgers: " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndProgressBar()
    End Sub
    ''' <summary>
    ''' Unticking the box unticks every entry in Chk_Containing, including entries the user ticked
    ''' by hand.
    ''' </summary>
    Private Sub Chk_Con_SelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_Con_SelectAll.CheckedChanged
        If Chk_Con_SelectAll.Checked = True Then
            SelectAll(Chk_Containing)
        ElseIf Chk_Con_SelectAll.Checked = False Then
            UnSelectAll(Chk_Containing)
        End If
    End Sub

End Class
