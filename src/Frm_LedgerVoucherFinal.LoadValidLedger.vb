' Fills this form's ledger pickers by querying an ODBC data source and deletes blank rows from the
' active Excel sheet. LoadValidLedgerGroup and LoadValidLedger each build a query string, choose a
' 32- or 64-bit DSN by process pointer size, fill a DataTable, and copy distinct non-empty names
' into form controls and into the shared lst and MySource collections, which they clear first.
' While they run, a progress bar is shown and Excel screen updating and alerts are switched off;
' both are restored at the end. Query errors are shown in a message box. The button handlers open
' a criteria dialog and copy Ext_Qry into Txt_Criteria1, or clear that box.
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports System.Management
Imports System.Security.AccessControl
Imports System.IO.StringReader
Imports System.Xml.XPath
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core

Imports System.Xml.Serialization
Imports Microsoft.Win32
Imports System.Drawing

Imports Microsoft.Office.Interop.Excel.WorksheetFunction

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    Private Sub LoadValidLedgerGroup()

        ' With no primary groups there is nothing to query, so the method leaves every list as it
        ' was and exits before Excel settings are changed; EndProgressBar is still called even
        ' though no bar was started.
        If DB_PriGrp_List.Count = 0 Then
            EndProgressBar()
            Exit Sub
        Else
            STartProgressBar()

            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' Cbo_LedgerName is emptied here but never refilled by this method, so it stays empty
            ' after a group load.
            Cbo_LedgerName.Items.Clear()

            Chk_Grpledger.Items.Clear()
            Cbo_LoadGroup.Items.Clear()

            lst.Clear()
            MySource.Clear()


            ' PriGRP starts as Nothing, which VB concatenation treats as an empty string. Each
            ' group adds one clause ending in " Or ". For example, the groups Sundry Debtors and
            ' A.B give `$Parent = "Sundry Debtors" Or $Parent Contains "A.B" Or `.
            Dim PriGRP As String = Nothing

            Dim PriGrp_number As Integer = 0
            For PriGrp_number = 0 To DB_PriGrp_List.Count - 1

                Dim CurrentPriGrp As String = Nothing

                CurrentPriGrp = DB_PriGrp_List(PriGrp_number).ToString

                ' A group name containing a dot is matched with Contains instead of exact
                ' equality.
                If CurrentPriGrp.Contains(".") Then
                    PriGRP = PriGRP + "$Parent Contains " & Chr(34) & CurrentPriGrp + Chr(34) & " Or "
                Else
                    PriGRP = PriGRP + "$Parent = " & Chr(34) & CurrentPriGrp + Chr(34) & " Or "
                End If

            Next

            ' These four trims strip the trailing " Or " one character class at a time: "...\" Or
            ' " becomes "...\" Or", then "...\" O", then "...\" ", then "...\"". The closing quote
            ' of the last clause stops the trimming, so group names are never cut.
            PriGRP = PriGRP.TrimEnd(" ")
            PriGRP = PriGRP.TrimEnd("r")
            PriGRP = PriGRP.TrimEnd("O")
            PriGRP = PriGRP.TrimEnd(" ")

            Try


                Dim TestConn As New OdbcConnection
                Dim tbl_report_select As New System.Data.DataTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each has its
                    ' own DSN. Errors here are swallowed; TestConn then remains the blank
                    ' connection created above, and the Open call below fails into the outer
                    ' Catch.
                    If IntPtr.Size = 4 Then

                        TestConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TestConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try


                Dim SQry As String = ""
                ' The whole OR chain becomes the Where clause, so a ledger is listed if its parent
                ' matches any selected group.
                SQry = "Select $Name as [Name] from ListofAllLedgers Where " & PriGRP & ""

                ' Open sits outside the inner Try, so the Finally only closes a connection that
                ' actually opened. A failed Open goes straight to the message box.
                TestConn.Open()
                Try
                    Dim tAdapter As New OdbcDataAdapter(SQry, TestConn)
                    tAdapter.Fill(tbl_report_select)
                Finally
                    TestConn.Close()
                End Try


                For Each Lrow As DataRow In tbl_report_select.Rows

                    ' Duplicates are detected against Chk_Grpledger's current items, so each name
                    ' is added at most once.
                    If Chk_Grpledger.Items.Contains(Lrow(0)) Then
                        Continue For
                    End If
                    ' A row whose first value compares equal to Nothing, for example an empty name
                    ' string, is skipped.
                    If Lrow(0) = Nothing Then
                        Continue For
                    End If

                    Chk_Grpledger.Items.Add(Lrow(0))
                    lst.Add(Lrow(0))

                Next
                ' Failures while copying into MySource are ignored. This method fills MySource but
                ' does not attach it to any control.
                Try
                    MySource.AddRange(lst.ToArray)
                Catch ex As Exception
                End Try

            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

            ' Reached after both success and a reported error, so Excel alerts and screen updating
            ' are always restored once the group list is non-empty.
            Call EndProgressBar()

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub

    Public Sub LoadValidLedger()

        ' Unlike the group load, this method has no early exit and always clears and rebuilds the
        ' ledger lists.
        Call STartProgressBar()

        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Cbo_LedgerName.Items.Clear()

        Chk_SelectLedger.Items.Clear()

        lst.Clear()
        MySource.Clear()

        ' The placeholder occupies index 0, which SelectedIndex = 0 later selects. Because
        ' duplicates are checked against this combo box, a ledger named exactly like the
        ' placeholder would also be skipped.
        Cbo_LedgerName.Items.Add("--Please Select Ledger Name--")


        ' The checked radio button chooses the source: all ledgers, ledgers from
        ' LedgerUnderExpensesGroup, or all ledgers limited to six income and expense primary
        ' groups. If none is checked, only the placeholder remains.
        If Rb_All_Ledgers.Checked = True Then

            Try

                Dim TestConn As New OdbcConnection
                Dim tbl_report_select As New System.Data.DataTable
                Try
                    If IntPtr.Size = 4 Then

                        TestConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TestConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try


                Dim SQry As String = ""

                If Chk_PrimaryGroup.Checked = True Then

                    Dim PriGrp As String = Nothing

                    ' This requires a selected item whenever Chk_PrimaryGroup is checked.
                    ' Otherwise the exception is reported below and the lists stay empty except
                    ' for the placeholder.
                    PriGrp = Cb_PrimaryGroupList.SelectedItem.ToString

                    ' "All" keeps ledgers with a non-zero opening balance, current-year balance,
                    ' cash inflow or cash outflow. A named group is filtered by primary group
                    ' only, with no balance condition.
                    If PriGrp = "All" Then
                        SQry = "Select $Name as [Name] From  ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else

                        If PriGrp.Contains(".") Then
                            SQry = "Select $Name as [Name] From  ListofAllLedgers Where $_PrimaryGroup Contains " & Chr(34) & PriGrp + Chr(34) & ""
                        Else
                            SQry = "Select $Name as [Name] From  ListofAllLedgers Where $_PrimaryGroup = " & Chr(34) & PriGrp + Chr(34) & ""
                        End If
                    End If
                Else
                    SQry = "Select $Name as [Name] From  ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If


                TestConn.Open()
                Try
                    Dim tAdapter As New OdbcDataAdapter(SQry, TestConn)
                    tAdapter.Fill(tbl_report_select)
                Finally
                    TestConn.Close()
                End Try

                For Each Lrow As DataRow In tbl_report_select.Rows

                    ' Each row is skipped if it is already listed, empty, or contains "Profit &
                    ' Loss A/c". The names that remain go to the checklist, the combo box and lst
                    ' in the same order.
                    If Cbo_LedgerName.Items.Contains(Lrow(0)) Then
                        Continue For
                    End If
                    If Lrow(0) = Nothing Then
                        Continue For
                    End If

                    If Lrow(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    End If

                    Chk_SelectLedger.Items.Add(Lrow(0))
                    Cbo_LedgerName.Items.Add(Lrow(0))
                    lst.Add(Lrow(0))
                Next

                Try

                    MySource.AddRange(lst.ToArray)
                    ' The autocomplete source is the MySource collection just filled, so typed
                    ' suggestions match the ledgers listed in the combo box.
                    Cbo_LedgerName.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName.AutoCompleteSource = AutoCompleteSource.CustomSource

                Catch ex As Exception

                End Try
                ' This runs only after the query succeeds; on an error the combo box keeps the
                ' placeholder but nothing is selected.
                Cbo_LedgerName.SelectedIndex = 0

            Catch ex As Exception
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        ElseIf Rb_Exp_Ledgers.Checked = True Then

            Try

                Dim TestConn As New OdbcConnection
                Dim tbl_report_select As New System.Data.DataTable
                Try
                    If IntPtr.Size = 4 Then

                        TestConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TestConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try


                Dim SQry As String = ""

                If Chk_PrimaryGroup.Checked = True Then

                    Dim PriGrp As String = Nothing

                    PriGrp = Cb_PrimaryGroupList.SelectedItem.ToString

                    If PriGrp = "All" Then
                        ' Same query shapes as the all-ledgers branch, read from
                        ' LedgerUnderExpensesGroup instead of ListofAllLedgers.
                        SQry = "Select $Name as [Name] From  LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                    Else

                        If PriGrp.Contains(".") Then
                            SQry = "Select $Name as [Name] From  LedgerUnderExpensesGroup Where $_PrimaryGroup Contains " & Chr(34) & PriGrp + Chr(34) & ""
                        Else
                            SQry = "Select $Name as [Name] From  LedgerUnderExpensesGroup Where $_PrimaryGroup = " & Chr(34) & PriGrp + Chr(34) & ""
                        End If

                    End If
                Else
                    SQry = "Select $Name as [Name] From  LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                End If


                TestConn.Open()
                Try
                    Dim tAdapter As New OdbcDataAdapter(SQry, TestConn)
                    tAdapter.Fill(tbl_report_select)
                Finally
                    TestConn.Close()
                End Try

                For Each Lrow As DataRow In tbl_report_select.Rows

                    If Cbo_LedgerName.Items.Contains(Lrow(0)) Then
                        Continue For
                    End If
                    If Lrow(0) = Nothing Then
                        Continue For
                    End If
                    If Lrow(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    End If

                    Chk_SelectLedger.Items.Add(Lrow(0))
                    Cbo_LedgerName.Items.Add(Lrow(0))
                    lst.Add(Lrow(0))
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
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try


        ElseIf Rb_Ext_Revenue.Checked = True Then

            Try

                Dim TestConn As New OdbcConnection
                Dim tbl_report_select As New System.Data.DataTable

                Try
                    If IntPtr.Size = 4 Then

                        TestConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        TestConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception

                End Try


                Dim SQry As String = ""

                If Chk_PrimaryGroup.Checked = True Then

                    Dim PriGrp As String = Nothing

                    PriGrp = Cb_PrimaryGroupList.SelectedItem.ToString

                    If PriGrp = "All" Then
                        ' In the revenue branch, "All" requires both membership in one of the six
                        ' listed primary groups and at least one non-zero balance or flow. The
                        ' parentheses keep the And from binding only to the last Or term.
                        SQry = "Select $Name as [Name] From  ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                    Else

                        If PriGrp.Contains(".") Then
                            ' A named primary group here queries ListofAllLedgers without the
                            ' six-group restriction or the balance filter, exactly as the
                            ' all-ledgers branch does.
                            SQry = "Select $Name as [Name] From  ListofAllLedgers Where $_PrimaryGroup Contains " & Chr(34) & PriGrp + Chr(34) & ""
                        Else
                            SQry = "Select $Name as [Name] From  ListofAllLedgers Where $_PrimaryGroup = " & Chr(34) & PriGrp + Chr(34) & ""
                        End If
                    End If

                Else


                    SQry = "Select $Name as [Name] From  ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                End If


                TestConn.Open()
                Try
                    Dim tAdapter As New OdbcDataAdapter(SQry, TestConn)
                    tAdapter.Fill(tbl_report_select)
                Finally
                    TestConn.Close()
                End Try

                For Each Lrow As DataRow In tbl_report_select.Rows


                    If Cbo_LedgerName.Items.Contains(Lrow(0)) Then
                        Continue For
                    End If
                    If Lrow(0) = Nothing Then
                        Continue For
                    End If
                    If Lrow(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    End If

                    Chk_SelectLedger.Items.Add(Lrow(0))
                    Cbo_LedgerName.Items.Add(Lrow(0))
                    lst.Add(Lrow(0))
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
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try


        End If

        ' Excel alerts and screen updating are restored on every path, including after a reported
        ' query error.
        Call EndProgressBar()

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub


    ''' <summary>
    ''' ShowDialog blocks until the criteria form closes, so Ext_Qry is read only afterwards.
    ''' </summary>
    Private Sub Btn_criteria1_Click(sender As Object, e As EventArgs) Handles Btn_criteria1.Click
        Dim Ob_DayBookqry = New Frm_DayBookcriteria
        Ob_DayBookqry.ShowDialog()
        Txt_Criteria1.Text = Ext_Qry
    End Sub

    Private Sub Btn_Clear1_Click(sender As Object, e As EventArgs) Handles Btn_Clear1.Click
        Txt_Criteria1.Text = ""
    End Sub
    ''' <summary>
    ''' Deletes every completely empty row from row 1 down to the last row of the active sheet's
    ''' used range. EndPrb runs whether or not a deletion fails.
    ''' </summary>
    Private Sub EmpRow()
        Try
            ' Counter is the last row of the used range. For a used range that starts at row 3 and
            ' spans 10 rows, it is 3 + 10 - 1 = 12.
            Dim Counter As Int64 = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            ' The loop runs from the bottom up so that deleting a row only shifts rows that have
            ' already been checked.
            For J = Counter To 1 Step -1
                ' CountA of zero means the row has no non-empty cells, so only fully blank rows
                ' are deleted.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(J)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(J).entirerow.delete
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Call EndPrb()
        Catch ex As Exception
            Call EndPrb()
        End Try
    End Sub

End Class
