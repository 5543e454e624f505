' Fills the primary-group combo box Cb_PrimaryGroupList1 from an ODBC data source. The query
' depends on which of three radio buttons is checked. The combo, lst2 and MySource2 are cleared
' together, and two fixed entries are added. Each distinct non-null group name from the result is
' then added to both the combo and lst2. Afterwards lst2 is copied into MySource2, which drives
' the combo's autocomplete. Excel screen updating, alerts and a progress bar are switched off and
' on around the whole load.
Imports System.Resources.ResXFileRef
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Ajax.Utilities
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Drawing.Text
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Drawing2D
Imports WinCustomPane
Imports TaskScheduler
Imports Microsoft.Win32.TaskScheduler

Partial Public Class Frm_LedgerVoucherFinal
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 0 of the combo is always the placeholder and index 1 is "All", so loaded group names
    ''' start at index 2. If no radio button is checked, only the two fixed entries remain and no
    ''' selection is made.
    ''' </summary>
    Private Sub LoadPrimaryGroup1()
        ' Excel redraw and alert dialogs stay suspended until the end of this method, where they
        ' are turned back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        STartProgressBar()
        ' All three collections are cleared together so the combo items, lst2 and the autocomplete
        ' source describe the same set of names.
        Cb_PrimaryGroupList1.Items.Clear()
        lst2.Clear()
        MySource2.Clear()
        Cb_PrimaryGroupList1.Items.Add("--Please Select Pri.Group--")
        Cb_PrimaryGroupList1.Items.Add("All")
        If Rb_All_Ledger1.Checked Then
            Try
                Dim con As New Odbc.OdbcConnection
                Dim dt As New Data.DataTable
                Try
                    ' A pointer size of 4 means a 32-bit process and 8 means 64-bit; each picks
                    ' the DSN for that bitness. For any other size, con keeps its parameterless
                    ' instance, Open throws, and the outer Catch shows the message.
                    If IntPtr.Size = 4 Then
                        con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim strSql As String = ""
                ' The query keeps only groups with activity: a nonzero opening balance, this-year
                ' balance, cash inflow or cash outflow.
                strSql = "Select $_PrimaryGroup From Groups Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                ' Finally disposes the connection even when Open or Fill throws. The exception
                ' still propagates to the outer Catch.
                Try
                    con.Open()
                    Dim da As New Odbc.OdbcDataAdapter(strSql, con)
                    da.Fill(dt)
                    con.Close()
                Finally
                    con.Dispose()
                End Try
                ' The result can repeat a group name once per matching record, so Contains skips
                ' names already in the combo. For example, rows "Sales Accounts", "Sales
                ' Accounts", "Direct Expenses" add two items and two lst2 entries.
                For Each dr As Data.DataRow In dt.Rows
                    If Cb_PrimaryGroupList1.Items.Contains(dr(0)) Then
                        Continue For
                    End If
                    If IsDBNull(dr(0)) OrElse dr(0) = Nothing Then Continue For
                    Cb_PrimaryGroupList1.Items.Add(dr(0))
                    lst2.Add(dr(0))
                Next
                ' Autocomplete is attached only after the loop, so it sees the complete
                ' de-duplicated list. Any failure here is swallowed and leaves the items without
                ' autocomplete.
                Try
                    MySource2.AddRange(lst2.ToArray)
                    Cb_PrimaryGroupList1.AutoCompleteCustomSource = MySource2
                    Cb_PrimaryGroupList1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList1.AutoCompleteSource = AutoCompleteSource.CustomSource

                Catch ex As Exception

                End Try

                ' Selecting the placeholder means no real group is chosen until the user picks
                ' one.
                Cb_PrimaryGroupList1.SelectedIndex = 0
            Catch ex As Exception
                ' After a failed query, the combo keeps the fixed entries plus any names added
                ' before the failure, and the placeholder is still selected.
                Cb_PrimaryGroupList1.SelectedIndex = 0
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        ElseIf Rb_Exp_ledger1.Checked Then
            Try
                Dim con As New Odbc.OdbcConnection
                Dim dt As New Data.DataTable
                Try
                    If IntPtr.Size = 4 Then
                        con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim strSql As String = ""
                ' Same flow as the all-ledger branch, but the names come from the expense-group
                ' ledger collection.
                strSql = "Select $_PrimaryGroup From LedgerUnderExpensesGroup Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
                Try
                    con.Open()
                    Dim da As New Odbc.OdbcDataAdapter(strSql, con)
                    da.Fill(dt)
                    con.Close()
                Finally
                    con.Dispose()
                End Try
                For Each dr As Data.DataRow In dt.Rows
                    If Cb_PrimaryGroupList1.Items.Contains(dr(0)) Then
                        Continue For
                    End If
                    If IsDBNull(dr(0)) OrElse dr(0) = Nothing Then Continue For
                    Cb_PrimaryGroupList1.Items.Add(dr(0))
                    lst2.Add(dr(0))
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
                Cb_PrimaryGroupList1.SelectedIndex = 0
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        ElseIf Rb_Monthly_Revenue.Checked Then
            Try
                Dim con As New Odbc.OdbcConnection
                Dim dt As New Data.DataTable
                Try
                    If IntPtr.Size = 4 Then
                        con = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        con = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try
                Dim strSql As String = ""
                ' The filter limits ledgers to the six purchase, sales, direct and indirect income
                ' and expense primary groups, and also requires some balance or cash-flow
                ' activity.
                strSql = "Select $_PrimaryGroup From ListofAllLedgers" &
                " Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses'" &
                " Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts')" &
                " And ($OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0)"
                Try
                    con.Open()
                    Dim da As New Odbc.OdbcDataAdapter(strSql, con)
                    da.Fill(dt)
                    con.Close()
                Finally
                    con.Dispose()
                End Try
                ' Many ledgers share one primary group, so the same Contains check collapses them
                ' to at most six distinct names.
                For Each dr As Data.DataRow In dt.Rows
                    If Cb_PrimaryGroupList1.Items.Contains(dr(0)) Then
                        Continue For
                    End If
                    If IsDBNull(dr(0)) OrElse dr(0) = Nothing Then Continue For
                    Cb_PrimaryGroupList1.Items.Add(dr(0))
                    lst2.Add(dr(0))
                Next
                ' As in the other branches, a failure while building the autocomplete source is
                ' ignored.
                Try
                    MySource2.AddRange(lst2.ToArray)
                    Cb_PrimaryGroupList1.AutoCompleteCustomSource = MySource2
                    Cb_PrimaryGroupList1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cb_PrimaryGroupList1.AutoCompleteSource = AutoCompleteSource.CustomSource

                Catch ex As Exception

                End Try

                Cb_PrimaryGroupList1.SelectedIndex = 0
            Catch ex As Exception
                Cb_PrimaryGroupList1.SelectedIndex = 0
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

        ' Runs after whichever branch was taken because each branch catches its own exceptions.
        ' This restores the progress bar, screen updating and alerts.
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
