' Partial form code that lets the user choose the scope of a daily breakup: ledgers or stock
' items, and the reporting period. For ledgers, it can narrow the choice to one primary group. The
' parent-group dialog then returns chosen groups through shared state, and their ledgers are
' loaded into a checklist. Primary groups and ledgers both come from a local ODBC data source,
' with the DSN chosen by process bitness. Each query fills the list controls, skipping duplicates
' and null values.
Imports Microsoft.Win32
Imports System.Data.Odbc
Imports System.Runtime.InteropServices.Marshal
Imports System.IO.Compression
Imports Newtonsoft.Json
Imports PRISAREX_Tab.CustomTabControl
Imports System.Net.Http
Imports System.Globalization.DateTimeFormatInfo
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form

    Private Sub Frm_DailyBreakup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        QuickTip = "Daily Breakup"
    End Sub

    Private Sub Rb_Ledgers_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Ledgers.CheckedChanged
        ' CheckedChanged also fires when a button is cleared, so only the newly checked button
        ' changes which panel is shown.
        If Rb_Ledgers.Checked = True Then
            Grp_Ledgers.Visible = True
            Grp_StockItem.Visible = False
        End If
    End Sub

    Private Sub Rb_StockItem_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_StockItem.CheckedChanged
        If Rb_StockItem.Checked = True Then
            Grp_StockItem.Visible = True
            Grp_Ledgers.Visible = False
        End If
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            Grp_CustomPeriod.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' The two financial-year routines are called before the custom-period panel is shown.
            GettingActiveFinYearStart()

            GettingActiveFinYearEnd()
            Grp_CustomPeriod.Visible = True
        End If
    End Sub

    Private Sub Chk_PrimaryGroup_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged

        Try
            If Chk_PrimaryGroup.Checked = True Then
                ' Ticking the box reloads the group list and clears the three ledger-selection
                ' modes, so no earlier choice outlives the new group.
                Cb_PrimaryGroupList.Enabled = True
                LoadPrimaryGroup()
                Rb_Parent.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                ' DB_PriGrp_Status is kept as the text "True" or "False", not as a Boolean.
                DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Enabled = False
                DB_PriGrp_Status = "False"
                ' Index 0 is the placeholder entry added by LoadPrimaryGroup.
                Cb_PrimaryGroupList.SelectedIndex = 0
            End If
        Catch ex As Exception

        End Try

    End Sub
    Private Sub LoadPrimaryGroup()
        Cb_PrimaryGroupList.Items.Clear()
        ' The placeholder stays at index 0, and Rb_Parent_CheckedChanged compares against this
        ' exact text, so the two strings must match.
        Cb_PrimaryGroupList.Items.Add("Please Select PrimaryGroup")

        STartProgressBar()
        Try
            Dim DB_Connection As New Odbc.OdbcConnection
            Dim DB_DataTable As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each picks the
                ' DSN registered for that bitness.
                If IntPtr.Size = 4 Then
                    DB_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    DB_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim SqlString As String = ""
            ' Only groups with a non-zero opening balance, current-year balance, inflow or outflow
            ' contribute their primary group.
            SqlString = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
            DB_Connection.Open()
            Try
                Dim DB_DataAdapter As New Odbc.OdbcDataAdapter(SqlString, DB_Connection)
                DB_DataAdapter.Fill(DB_DataTable)
            Finally
                DB_Connection.Close()
                DB_Connection.Dispose()
            End Try
            For Each o As DataRow In DB_DataTable.Rows
                ' Many groups share one primary group, so repeats are skipped; rows with a null
                ' value are skipped too.
                If Cb_PrimaryGroupList.Items.Contains(o(0)) = True Then
                Else
                    If o(0) = Nothing Then
                    Else
                        Cb_PrimaryGroupList.Items.Add(o(0))
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("Unable to load primary groups: " + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Resetting to the placeholder raises SelectedIndexChanged, which clears the ledger lists
        ' and modes.
        Cb_PrimaryGroupList.SelectedIndex = 0
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' A different primary group invalidates any ledgers already listed or chosen, so every mode
    ''' and list is cleared.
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
    ''' Despite its name, this runs on Click, so it runs again each time the already-checked button
    ''' is clicked, reopening the dialog.
    ''' </summary>
    Private Sub Rb_Parent_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Parent.Click
        If Rb_Parent.Checked = True Then

            Grp_Grouped.Visible = True
            Chk_Grpledger.Items.Clear()
            DB_Ledgers_Status = "All"
            If Chk_PrimaryGroup.Checked = True Then
                ' When filtering by primary group, the placeholder or no selection stops the
                ' handler before the dialog opens.
                If Cb_PrimaryGroupList.SelectedItem Is Nothing OrElse Cb_PrimaryGroupList.SelectedItem.ToString = "Please Select PrimaryGroup" Then
                    MessageBox.Show("Please Select Primary Group", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    DB_PriGrp_Name = Cb_PrimaryGroupList.SelectedItem.ToString
                End If
            Else
                DB_PriGrp_Name = Nothing
            End If

            Dim Ld_Grp As New Frm_SelectLedgerBasedOnParent
            Ld_Grp.ShowDialog()
            Ld_Grp.Dispose()
            ' If Close_LoadingBox holds "Close", the ledger list is left empty; any other value
            ' loads the ledgers.
            If Close_LoadingBox = "Close" Then
            Else
                LoadValidLedgerGroup()
            End If

            Grp_Equal.Visible = False
            Grp_Containing.Visible = False
            EndProgressBar()
        End If
    End Sub
    ''' <summary>
    ''' Builds a WHERE clause from DB_PriGrp_List and fills Chk_Grpledger with the distinct,
    ''' non-null ledger names whose parent is one of those groups.
    ''' </summary>
    Private Sub LoadValidLedgerGroup()
        Dim LoadLedgerCriteria As String = Nothing
        For i = 0 To DB_PriGrp_List.Count - 1
            Dim DB_priGrp As String = Nothing
            ' Single quotes are doubled so a group name containing an apostrophe stays inside its
            ' string literal.
            DB_priGrp = DB_PriGrp_List(i).ToString.Replace("'", "''")
            LoadLedgerCriteria = LoadLedgerCriteria + "$Parent = '" + DB_priGrp + "' Or "
        Next
        ' These four trims strip the trailing " Or ". For groups A and B, "$Parent = 'A' Or
        ' $Parent = 'B' Or " loses " ", "r", "O" and " " in turn, leaving "$Parent = 'A' Or
        ' $Parent = 'B'". The closing quote stops the trims from eating further.
        LoadLedgerCriteria = LoadLedgerCriteria.TrimEnd(" ")
        LoadLedgerCriteria = LoadLedgerCriteria.TrimEnd("r")
        LoadLedgerCriteria = LoadLedgerCriteria.TrimEnd("O")
        LoadLedgerCriteria = LoadLedgerCriteria.TrimEnd(" ")

        Chk_Grpledger.Items.Clear()
        STartProgressBar()

        Try
            Dim DB_Connection As New Odbc.OdbcConnection
            Dim DB_DataTable As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    DB_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    DB_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim SqlString As String = ""
            SqlString = "Select $Name As [Name] From ListofAllLedgers Where " + LoadLedgerCriteria + ""
            DB_Connection.Open()
            Try
                Dim DB_DataAdapter As New Odbc.OdbcDataAdapter(SqlString, DB_Connection)
                DB_DataAdapter.Fill(DB_DataTable)
            Finally
                DB_Connection.Close()
                DB_Connection.Dispose()
            End Try
            For Each o As DataRow In DB_DataTable.Rows
                If Chk_Grpledger.Items.Contains(o(0)) = True Then
                Else
                    If o(0) = Nothing Then
                    Else
                        Chk_Grpledger.Items.Add(o(0))
                    End If
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("Unable to load ledgers: " + ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        EndProgressBar()


    End Sub
    Private Sub Chk_GrpSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_GrpSelectAll.CheckedChanged
        If Chk_GrpSelectAll.Checked = True Then
            ' SelectAll and UnSelectAll act on the grouped-ledger checklist as a whole.
            SelectAll(Chk_Grpledger)
        ElseIf Chk_GrpSelectAll.Checked = False Then
            UnSelectAll(Chk_Grpledger)
        End If
    End Sub


End Class
