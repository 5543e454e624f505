' Fills the month-wise tab of a purchase register form with supplier ledgers read through ODBC
' from a local Tally ODBC server on port 9000. Each time that tab is selected, the ledger combo
' box, the checked list box and the autocomplete source are cleared and rebuilt from the same
' query result. Picking a name in the combo box checks the matching entry in the checked list. The
' GST detail checkboxes are enabled only while no ledger is checked.
Imports System.Data.Odbc

Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab.Name = "Input" Then

        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then '(MonthWise)
            ' Progress reporting and host-application screen updates and alerts are switched off
            ' before the slow ODBC read.
            GlobalVariable1.STartProgressBar()
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                ' Txt_FinYear gets Mon_Year, which is read after GettingActiveFinYearStart runs.
                ' Any failure leaves the text box unchanged.
                GettingActiveFinYearStart()
                Try
                    Txt_FinYear.Text = Mon_Year
                Catch ex As Exception
                End Try
            Catch ex As Exception
            End Try

            ' All four collections are cleared so that re-selecting the tab does not add the
            ' ledgers a second time.
            Cbo_LedgerName1.Items.Clear()
            Chk_SelectLedger1.Items.Clear()
            lst.Clear()
            MySource.Clear()

            Cbo_LedgerName1.Items.Add("--Please Select Ledger Name--")

            Try
                Dim odbcDrCompCon As New OdbcConnection
                Dim dtTable As New DataTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN is
                    ' chosen to match the process bitness.
                    If IntPtr.Size = 4 Then
                        odbcDrCompCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        odbcDrCompCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If
                Catch ex As Exception
                End Try

                Dim Query As String = ""
                Query = ""
                ' Only ledgers whose primary group is 'Sundry Creditors' are listed.
                Query = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors'"

                ' The connection is closed in the Finally block even if Fill throws. The outer
                ' Catch then drops the error, leaving only the placeholder in the combo box.
                odbcDrCompCon.Open()
                Try
                    Dim odbcSCCommand As New OdbcDataAdapter(Query, odbcDrCompCon)
                    odbcSCCommand.Fill(dtTable)
                Finally
                    odbcDrCompCon.Close()
                End Try

                For Each dtRow As DataRow In dtTable.Rows
                    ' Rows are skipped if the name is already listed, compares equal to Nothing,
                    ' or contains "Profit & Loss A/c". The three collections therefore stay
                    ' aligned.
                    If Cbo_LedgerName1.Items.Contains(dtRow(0)) Then
                        Continue For
                    ElseIf dtRow(0) = Nothing Then
                        Continue For
                    ElseIf dtRow(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    End If
                    Chk_SelectLedger1.Items.Add(dtRow(0))

                    Cbo_LedgerName1.Items.Add(dtRow(0))

                    lst.Add(dtRow(0))
                Next
                Try
                    MySource.AddRange(lst.ToArray)
                    Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                ' Index 0 is the placeholder, so the SelectedIndexChanged handler below finds no
                ' matching ledger and checks nothing.
                Cbo_LedgerName1.SelectedIndex = 0
            Catch ex As Exception
            End Try
            GlobalVariable1.EndProgressBar()
        End If
    End Sub

    Private Sub Cbo_LedgerName1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName1.SelectedIndexChanged
        Try
            ' A selected name checks and highlights every entry in Chk_SelectLedger1 with the same
            ' text. It never unchecks earlier choices.
            Dim lItemSelected_Left As String = Cbo_LedgerName1.SelectedItem.ToString()
            ''Check all corresponding items in the target listbox
            For i As Integer = 0 To Chk_SelectLedger1.Items.Count - 1 'Used to get rows count from left listbox1
                If lItemSelected_Left = Chk_SelectLedger1.Items(i).ToString() Then
                    Chk_SelectLedger1.SetItemCheckState(i, CheckState.Checked)
                    Chk_SelectLedger1.SetSelected(i, True)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Cbo_LedgerName1_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName1.KeyDown
        ' Any key press closes the drop-down list, so typing goes through the SuggestAppend
        ' autocomplete instead.
        Cbo_LedgerName1.DroppedDown = False
    End Sub
    Private Sub Chk_SelectAll1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll1.CheckedChanged
        If Chk_SelectAll1.Checked = True Then 'This Code is used to select all
            GlobalVariable1.SelectAll(Chk_SelectLedger1)
        Else
            GlobalVariable1.UnSelectAll(Chk_SelectLedger1)
        End If
    End Sub
    Private Sub Chk_SelectLedger1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_SelectLedger1.SelectedIndexChanged
        ' Checking any ledger unchecks and disables the four party GST columns. When no ledger is
        ' checked, all four are checked and re-enabled. The count is read whenever the list's
        ' selection changes.
        If Chk_SelectLedger1.CheckedItems.Count > 0 Then
            Chk_MW_PartyGSTIN.Checked = False
            Chk_MW_PartyGSTIN.Enabled = False
            Chk_MW_GSTRegType.Checked = False
            Chk_MW_GSTRegType.Enabled = False
            Chk_MW_StateName.Checked = False
            Chk_MW_StateName.Enabled = False
            Chk_MW_PlaceofSupply.Checked = False
            Chk_MW_PlaceofSupply.Enabled = False
        Else
            Chk_MW_PartyGSTIN.Checked = True
            Chk_MW_PartyGSTIN.Enabled = True
            Chk_MW_GSTRegType.Checked = True
            Chk_MW_GSTRegType.Enabled = True
            Chk_MW_StateName.Checked = True
            Chk_MW_StateName.Enabled = True
            Chk_MW_PlaceofSupply.Checked = True
            Chk_MW_PlaceofSupply.Enabled = True
        End If
    End Sub
End Class
