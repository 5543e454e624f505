' Loads ledger names from a local ODBC accounting data source into this form's combo box and
' checked lists. The query used depends on the ledger-scope radio buttons and the optional
' primary-group filter. Each loader builds a query string, opens a connection chosen by process
' bitness, fills a DataTable, and then copies the unique names across. The loaders share the lst
' list and the MySource autocomplete collection: LoadValidLedger2 clears and rebuilds both, while
' LoadValidLedgerGroup2 only appends, so its names add to whatever an earlier load left. While
' they run, the loaders switch off host screen updating and alerts and show the shared progress
' bar, then restore the host settings before returning.
Imports System.Data.Odbc
Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the ledger picker. Cbo_LedgerName2 gets a placeholder plus every fetched name,
    ''' Chk_SelectLedger2 and lst get the same names, and MySource becomes the combo's autocomplete
    ''' list. It also records the financial year on GlobalVariable1 before querying, so Txt_FinYear
    ''' must hold a numeric year.
    ''' </summary>
    Public Sub LoadValidLedger2()
        ' Host redraw and alert dialogs stay off for the whole load; both the early exit and the
        ' normal end below switch them back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Validation happens before anything is cleared, so a missing or non-numeric year leaves
        ' the current lists exactly as they were.
        If Txt_FinYear.Text = "" OrElse Not IsNumeric(Txt_FinYear.Text) Then
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' All four collections are emptied together so that the combo, the checklist, lst and
        ' MySource always reflect one and the same query result.
        Cbo_LedgerName2.Items.Clear()
        lst.Clear()
        MySource.Clear()
        Chk_SelectLedger2.Items.Clear()

        ' The placeholder sits at index 0. The duplicate test below also skips any fetched name
        ' equal to it, and SelectedIndex = 0 at the end of each branch selects it.
        Cbo_LedgerName2.Items.Add("--Please Select Ledger Name--")


        GlobalVariable1.FinYearStart = Txt_FinYear.Text
        ' The + makes VB convert the text to a number, so entering 2023 gives FinYearStart "2023"
        ' and FinYearEnd 2024.
        GlobalVariable1.FinYearEnd = Txt_FinYear.Text + 1
        GlobalVariable1.STartProgressBar()
        ' The three branches differ only in the source collection and the group filter. They cover
        ' all ledgers, ledgers under expense groups, or ledgers whose primary group is one of six
        ' direct, indirect, purchase or sales groups.
        If Rb_All_Ledger1.Checked = True Then
            Try
                Dim Con As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    ' Pointer size picks the data source name matching the process: 4 bytes for a
                    ' 32-bit process, 8 for 64-bit, both on local port 9000. Anything thrown while
                    ' building the connection is discarded, so a failure only surfaces at Open and
                    ' is reported by the outer Catch.
                    If IntPtr.Size = 4 Then
                        Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str1 As String
                Str1 = ""
                ' When the group filter is unchecked, or "All" is chosen, only ledgers with a
                ' nonzero opening balance, current-year balance, cash inflow or cash outflow are
                ' kept. Picking a single group replaces that balance test with the group test.
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1PriGrp As String = Nothing
                    str1PriGrp = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1PriGrp = "All" Then
                        Str1 = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        ' A group name containing a dot is matched as a substring with Contains,
                        ' and any other name needs an exact match. In both cases the name is
                        ' placed between double quotes inside the query text.
                        If str1PriGrp.Contains(".") Then
                            Str1 = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup Contains """ & str1PriGrp & """"
                        Else
                            Str1 = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & str1PriGrp & """"

                        End If
                    End If
                Else
                    Str1 = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If
                ' Close sits in Finally so the connection is released even when Fill throws; the
                ' exception still reaches the outer Catch.
                Con.Open()
                Try
                    Dim adapt As New OdbcDataAdapter(Str1, Con)
                    adapt.Fill(Dt)
                Finally
                    Con.Close()
                End Try
                ' Only column 0, the Name alias from the query, is read from each row.
                For Each dr As DataRow In Dt.Rows
                    ' Rows are taken in query order. Names already in the combo, empty values and
                    ' any name containing "Profit & Loss A/c" are skipped, so a name returned
                    ' twice appears once in each of the three lists.
                    If Cbo_LedgerName2.Items.Contains(dr(0)) Then Continue For
                    If dr(0) = Nothing Then Continue For
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then Continue For

                    Chk_SelectLedger2.Items.Add(dr(0))
                    Cbo_LedgerName2.Items.Add(dr(0))
                    lst.Add(CStr(dr(0)))
                Next
                Try
                    ' Errors while wiring autocomplete are ignored, so the combo still keeps its
                    ' items and selects the placeholder.
                    MySource.AddRange(lst.ToArray)
                    Cbo_LedgerName2.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName2.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cbo_LedgerName2.SelectedIndex = 0
            Catch ex As Exception
                ' A connection or query error is shown to the user, and the method then carries on
                ' to the shared cleanup at its end. Names added before the error stay in the
                ' lists.
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_Exp_ledger1.Checked = True Then
            ' Same flow as the branch above, but the source is LedgerUnderExpensesGroup, so only
            ' ledgers under expense groups are offered.
            Try
                Dim Con As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str1 As String
                Str1 = ""
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1PriGrp As String = Nothing
                    str1PriGrp = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1PriGrp = "All" Then
                        Str1 = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else
                        If str1PriGrp.Contains(".") Then
                            Str1 = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup Contains """ & str1PriGrp & """"
                        Else
                            Str1 = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = """ & str1PriGrp & """"
                        End If
                    End If
                Else
                    Str1 = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If
                Con.Open()
                Try
                    Dim adapt As New OdbcDataAdapter(Str1, Con)
                    adapt.Fill(Dt)
                Finally
                    Con.Close()
                End Try
                For Each dr As DataRow In Dt.Rows
                    If Cbo_LedgerName2.Items.Contains(dr(0)) Then Continue For
                    If dr(0) = Nothing Then Continue For
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then Continue For

                    Chk_SelectLedger2.Items.Add(dr(0))
                    Cbo_LedgerName2.Items.Add(dr(0))
                    lst.Add(CStr(dr(0)))
                Next
                Try
                    MySource.AddRange(lst.ToArray)
                    Cbo_LedgerName2.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName2.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cbo_LedgerName2.SelectedIndex = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_Monthly_Revenue.Checked = True Then
            ' Same flow again over ListofAllLedgers. Here the "All" and unfiltered queries also
            ' restrict the primary group to six revenue-side and expense-side groups.
            Try
                Dim Con As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str1 As String
                Str1 = ""
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1PriGrp As String = Nothing
                    str1PriGrp = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1PriGrp = "All" Then
                        ' The parentheses group the six primary-group tests, so the balance test
                        ' must hold in addition to any one of them matching.
                        Str1 = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                    Else
                        If str1PriGrp.Contains(".") Then
                            Str1 = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup Contains """ & str1PriGrp & """"
                        Else
                            Str1 = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & str1PriGrp & """"
                        End If
                    End If
                Else
                    Str1 = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                End If
                Con.Open()
                Try
                    Dim adapt As New OdbcDataAdapter(Str1, Con)
                    adapt.Fill(Dt)
                Finally
                    Con.Close()
                End Try
                For Each dr As DataRow In Dt.Rows
                    If Cbo_LedgerName2.Items.Contains(dr(0)) Then Continue For
                    If dr(0) = Nothing Then Continue For
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then Continue For

                    Chk_SelectLedger2.Items.Add(dr(0))
                    Cbo_LedgerName2.Items.Add(dr(0))
                    lst.Add(CStr(dr(0)))
                Next
                Try
                    MySource.AddRange(lst.ToArray)
                    Cbo_LedgerName2.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName2.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName2.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception
                End Try
                Cbo_LedgerName2.SelectedIndex = 0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        ' Screen updating and alerts are turned back on here and on the early exit for the year.
        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    ''' <summary>
    ''' Fills Chk_Containing2 with the ledger names that contain the text typed in Txt_Containing2,
    ''' ignoring case. Unlike LoadValidLedger2, it applies no balance test and leaves the combo, lst
    ''' and MySource untouched; the search text is kept in the ContainsLedger field.
    ''' </summary>
    Private Sub LoadContainsLedger2()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Text made only of spaces counts as empty. EndProgressBar is called here even though this
        ' method has not started the bar yet.
        If Trim(Txt_Containing2.Text) = "" Then
            GlobalVariable1.EndProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            MessageBox.Show("Please enter ledger name", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        GlobalVariable1.STartProgressBar()
        ' Only the results checklist is reset, so each search replaces the previous matches rather
        ' than adding to them.
        Chk_Containing2.Items.Clear()
        If Rb_All_Ledger1.Checked = True Then
            Try
                Dim Con As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str1 As String
                Str1 = ""
                ' The trimmed search text is stored before the query and is used by the row filter
                ' after the fetch.
                ContainsLedger = Trim(Txt_Containing2.Text)
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1PriGrp As String = Nothing
                    str1PriGrp = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    ' The group choice narrows the fetch at the data source, while the text match
                    ' happens afterwards in this process.
                    If str1PriGrp = "All" Then
                        Str1 = "Select $Name as [Name] from ListofAllLedgers"
                    Else
                        ' In this method a dotted group name gets no substring treatment, so the
                        ' selected group must match the primary group exactly.
                        Str1 = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & str1PriGrp & """"
                    End If
                Else
                    Str1 = "Select $Name as [Name] from ListofAllLedgers"
                End If
                Con.Open()
                Try
                    Dim adapt As New OdbcDataAdapter(Str1, Con)
                    adapt.Fill(Dt)
                Finally
                    Con.Close()
                End Try
                For Each dr As DataRow In Dt.Rows
                    If Chk_Containing2.Items.Contains(dr(0)) Then Continue For
                    If dr(0) = Nothing Then Continue For
                    ' The match is an ordinal, case-insensitive substring search. With "bank"
                    ' typed, "Bank Charges" passes and "Petty Cash" is skipped.
                    If dr(0).ToString.IndexOf(ContainsLedger, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then Continue For
                    Chk_Containing2.Items.Add(dr(0))
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_Exp_ledger1.Checked = True Then
            ' Same search as the branch above, run over LedgerUnderExpensesGroup instead of all
            ' ledgers.
            Try
                Dim Con As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str1 As String
                Str1 = ""
                ContainsLedger = Trim(Txt_Containing2.Text)
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1PriGrp As String = Nothing
                    str1PriGrp = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1PriGrp = "All" Then
                        Str1 = "Select $Name as [Name] from LedgerUnderExpensesGroup"
                    Else
                        Str1 = "Select $Name as [Name] from LedgerUnderExpensesGroup Where $_PrimaryGroup = """ & str1PriGrp & """"
                    End If
                Else
                    Str1 = "Select $Name as [Name] from LedgerUnderExpensesGroup"
                End If
                Con.Open()
                Try
                    Dim adapt As New OdbcDataAdapter(Str1, Con)
                    adapt.Fill(Dt)
                Finally
                    Con.Close()
                End Try
                For Each dr As DataRow In Dt.Rows
                    If Chk_Containing2.Items.Contains(dr(0)) Then Continue For
                    If dr(0) = Nothing Then Continue For
                    If dr(0).ToString.IndexOf(ContainsLedger, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then Continue For
                    Chk_Containing2.Items.Add(dr(0))
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        ElseIf Rb_Monthly_Revenue.Checked = True Then
            ' Same search over ListofAllLedgers, limited to the six primary groups listed below
            ' unless a single group is chosen.
            Try
                Dim Con As New OdbcConnection
                Dim Dt As New DataTable
                Try
                    If IntPtr.Size = 4 Then
                        Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim Str1 As String
                Str1 = ""
                ContainsLedger = Trim(Txt_Containing2.Text)
                If Chk_PrimaryGroup1.Checked = True Then
                    Dim str1PriGrp As String = Nothing
                    str1PriGrp = Cb_PrimaryGroupList1.SelectedItem.ToString()
                    If str1PriGrp = "All" Then
                        Str1 = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')"
                    Else
                        Str1 = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = """ & str1PriGrp & """"
                    End If
                Else
                    Str1 = "Select $Name as [Name] from ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')"
                End If
                Con.Open()
                Try
                    Dim adapt As New OdbcDataAdapter(Str1, Con)
                    adapt.Fill(Dt)
                Finally
                    Con.Close()
                End Try
                For Each dr As DataRow In Dt.Rows
                    If Chk_Containing2.Items.Contains(dr(0)) Then Continue For
                    If dr(0) = Nothing Then Continue For
                    If dr(0).ToString.IndexOf(ContainsLedger, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then Continue For
                    Chk_Containing2.Items.Add(dr(0))
                Next
            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
    ''' <summary>
    ''' Adds to Chk_Grpledger2 every ledger whose parent matches a group in
    ''' GlobalVariable1.DB_PriGrp_List, using one combined Or criterion. It clears neither
    ''' Chk_Grpledger2 nor lst, so repeated calls accumulate names, and MySource receives only names
    ''' it does not already hold.
    ''' </summary>
    Private Sub LoadValidLedgerGroup2()
        Dim CriteriaDBPriGrp As String
        ' An empty group list leaves no criterion to build, so the method returns before changing
        ' any host setting.
        If GlobalVariable1.DB_PriGrp_List.Count = 0 Then
            GlobalVariable1.EndProgressBar()
            Exit Sub
        End If
        ' The year check also exits with screen updating unchanged, because updating is switched
        ' off only further down.
        If Txt_FinYear.Text = "" OrElse Not IsNumeric(Txt_FinYear.Text) Then
            GlobalVariable1.EndProgressBar()
            MessageBox.Show("Please enter Fin. Year Beginning", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        GlobalVariable1.STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' The year is recorded on GlobalVariable1 exactly as in LoadValidLedger2, although the
        ' query below does not use it.
        GlobalVariable1.FinYearStart = Txt_FinYear.Text
        GlobalVariable1.FinYearEnd = Txt_FinYear.Text + 1

        CriteriaDBPriGrp = Nothing
        ' Each group adds one test followed by " Or ". With "Sundry Debtors" and "Bank Accounts",
        ' the string becomes $Parent = "Sundry Debtors" Or $Parent = "Bank Accounts" Or with a
        ' trailing space.
        For i = 0 To GlobalVariable1.DB_PriGrp_List.Count - 1
            Dim str1PriGrp As String = Nothing
            str1PriGrp = GlobalVariable1.DB_PriGrp_List.Item(i).ToString()
            ' Dotted group names become substring tests on $Parent and the rest become exact
            ' tests, matching on the parent rather than the primary group.
            If str1PriGrp.Contains(".") Then
                CriteriaDBPriGrp = CriteriaDBPriGrp + "$Parent Contains """ & str1PriGrp & """" & " Or "
            Else
                CriteriaDBPriGrp = CriteriaDBPriGrp + "$Parent = """ & str1PriGrp & """" & " Or "
            End If
        Next i
        ' The four TrimEnd calls remove the trailing " Or " one character kind at a time: space,
        ' r, O, space. The example criterion then ends at the closing quote of "Bank Accounts".
        CriteriaDBPriGrp = CriteriaDBPriGrp.TrimEnd(" "c)
        CriteriaDBPriGrp = CriteriaDBPriGrp.TrimEnd("r"c)
        CriteriaDBPriGrp = CriteriaDBPriGrp.TrimEnd("O"c)
        CriteriaDBPriGrp = CriteriaDBPriGrp.TrimEnd(" "c)

        Try
            Dim Con As New OdbcConnection
            Dim Dt As New DataTable
            Try
                If IntPtr.Size = 4 Then
                    Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim Str1 As String
            Str1 = ""
            ' The criterion forms the whole Where clause, which is why the empty-list check at the
            ' top has to run first.
            Str1 = "Select $Name as [Name] from ListofAllLedgers Where " & CriteriaDBPriGrp & ""
            Con.Open()
            Try
                Dim adapt As New OdbcDataAdapter(Str1, Con)
                adapt.Fill(Dt)
            Finally
                Con.Close()
            End Try
            For Each dr As DataRow In Dt.Rows
                ' Names already in the checklist and empty values are skipped. Unlike the other
                ' loaders, this one does not filter out the profit and loss ledger.
                If Chk_Grpledger2.Items.Contains(dr(0)) Then Continue For
                If dr(0) = Nothing Then Continue For
                Chk_Grpledger2.Items.Add(dr(0))
                lst.Add(CStr(dr(0)))
            Next
            Try
                ' The Contains check keeps MySource free of repeats, even though lst can hold
                ' names from earlier loads and can repeat them.
                For Each n As String In lst
                    If Not MySource.Contains(n) Then MySource.Add(n)
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        GlobalVariable1.EndProgressBar()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub


    ''' <summary>
    ''' When the all-voucher-types option is on, the voucher-type checklist and its select-all box
    ''' are hidden; turning the option off shows them again. The ElseIf covers the only other state,
    ''' so their visibility always follows the button.
    ''' </summary>
    Private Sub Rb_Ext_All_CheckedChanged_1(sender As Object, e As EventArgs) Handles Rb_Ext_All.CheckedChanged
        If Rb_Ext_All.Checked = True Then
            Chk_Ext_VchType.Visible = False
            Chk_Vch_SelectAll.Visible = False
        ElseIf Rb_Ext_All.Checked = False Then
            Chk_Ext_VchType.Visible = True
            Chk_Vch_SelectAll.Visible = True
        End If
    End Sub


End Class
