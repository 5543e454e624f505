' Loads the ledger lists for the month-wise tab. When that tab opens, the form reads the active
' financial year and queries a local ODBC source for the ledgers whose primary group is Sundry
' Debtors. It fills a combo box, a checked list and the combo's autocomplete list with those
' names. Picking a name in the combo checks the matching list entry. Checking any ledger clears
' and locks four party-detail options, and unchecking every ledger restores them.
Imports System.Data.Odbc

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

#Region "Month Wise"
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Only the MonthWise tab loads anything. Selecting the Input tab does nothing here.
        If TabControl1.SelectedTab.Name = "Input" Then
        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then
            STartProgressBar()
            ' The host application's screen updating and alerts are switched off while the ledger
            ' data loads.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Try
                ' GettingActiveFinYearStart swallows its own errors, so a failed read is seen as an
                ' empty year.
                Mon_Year = Nothing
                GettingActiveFinYearStart()

                Try
                    Txt_FinYear.Text = Mon_Year
                Catch ex As Exception

                End Try
                ' An empty year only triggers a notice. The ledger list is still loaded after it.
                If Mon_Year = "" Then
                    MessageBox.Show("The active financial year could not be read.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception

            End Try
            ' All four collections are emptied before refilling, so reopening the tab does not
            ' stack duplicate names. The placeholder added next becomes item 0.
            Cbo_LedgerName1.Items.Clear()
            Chk_SelectLedger1.Items.Clear()
            lst.Clear()
            MySource.Clear()
            Cbo_LedgerName1.Items.Add("--Please Select Ledger Name--")

            Try
                Dim tallycon As New Odbc.OdbcConnection
                Dim tallydt As New System.Data.DataTable

                Try


                    ' IntPtr.Size gives the process bitness, 4 bytes for a 32-bit process and 8
                    ' for a 64-bit one, and this picks the matching DSN. If neither case applies,
                    ' the connection has no connection string, Open throws, and the outer Catch
                    ' shows the message.
                    If (IntPtr.Size = 4) Then
                        tallycon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf (IntPtr.Size = 8) Then
                        tallycon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                    End If
                Catch ex As Exception
                End Try
                Dim TallyQuery1 As String = ""

                TallyQuery1 = ""
                TallyQuery1 = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors'"
                ' Finally closes the connection even when Open or Fill throws. The exception then
                ' reaches the outer Catch and is shown to the user.
                Try
                    tallycon.Open()
                    Dim Da As OdbcDataAdapter = New Odbc.OdbcDataAdapter(TallyQuery1, tallycon)
                    Da.Fill(tallydt)
                Finally
                    tallycon.Close()
                End Try
                ' Some rows are skipped: a name already in the combo, a value equal to Nothing, or
                ' a name containing "Profit & Loss A/c". For example, if a ledger name appears
                ' twice, only one entry is added to each control.
                For Each row As DataRow In tallydt.Rows
                    If Cbo_LedgerName1.Items.Contains(row(0)) = True Then

                    Else
                        If row(0) = Nothing Then

                        Else
                            If row(0).ToString.Contains("Profit & Loss A/c") Then
                            Else
                                Chk_SelectLedger1.Items.Add(row(0))
                                Cbo_LedgerName1.Items.Add(row(0))
                                lst.Add(CStr(row(0)))
                            End If

                        End If

                    End If

                Next
                Try
                    ' The autocomplete source is built from lst, so suggestions match exactly the
                    ' names added to the two controls.
                    MySource.AddRange(lst.ToArray)

                    Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try
                ' Selecting the placeholder raises the combo's SelectedIndexChanged handler. No
                ' list entry matches the placeholder text, so nothing gets checked.
                Cbo_LedgerName1.SelectedIndex = 0


            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            EndProgressBar()
        End If

    End Sub
    Private Sub Cbo_LedgerName1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName1.SelectedIndexChanged
        Try
            ' If nothing is selected, SelectedItem is Nothing and ToString throws. The Catch below
            ' silently ignores this.
            Dim CB_LedgerName As String = Cbo_LedgerName1.SelectedItem.ToString
            Dim CL_LedgerName As String

            For ch As Integer = 0 To Chk_SelectLedger1.Items.Count - 1
                CL_LedgerName = Chk_SelectLedger1.Items(ch).ToString
                ' Matching is exact, case-sensitive string equality. Every list entry equal to the
                ' chosen name is checked and selected.
                If CB_LedgerName = CL_LedgerName Then
                    Chk_SelectLedger1.SetItemCheckState(ch, CheckState.Checked)
                    Chk_SelectLedger1.SetSelected(ch, True)
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Cbo_LedgerName1_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName1.KeyDown
        ' Any key press closes the drop-down, so typing works through the autocomplete suggestions
        ' rather than the open list.
        Cbo_LedgerName1.DroppedDown = False
    End Sub

    Private Sub Chk_SelectAll1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll1.CheckedChanged
        If Chk_SelectAll1.Checked Then
            SelectAll(Chk_SelectLedger1)

        Else

            UnSelectAll(Chk_SelectLedger1)

        End If
    End Sub

    Private Sub Chk_SelectLedger1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_SelectLedger1.SelectedIndexChanged
        ' Any checked ledger at all locks all four options in the unchecked state. With zero
        ' checked, all four are checked and enabled again.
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

    Private Sub Chk_SelectLedger1_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles Chk_SelectLedger1.ItemCheck
        ' CheckedItems still holds the old state here, so the update runs once the change is applied.
        Me.BeginInvoke(New MethodInvoker(Sub() Chk_SelectLedger1_SelectedIndexChanged(Chk_SelectLedger1, EventArgs.Empty)))
    End Sub
#End Region
End Class
