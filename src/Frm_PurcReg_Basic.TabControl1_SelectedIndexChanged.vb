' Drives the month-wise tab of the purchase register form: each time that tab is chosen it reads
' the active financial year, then fills a ledger combo box, a checked list and an autocomplete
' source with the names of ledgers in the Sundry Creditors group, read over ODBC. Choosing a name
' in the combo box checks the same name in the list, and the number of checked names decides
' whether four party-detail options can be used. The combo box, the checked list and the shared
' fields lst and MySource are refilled together, so their entries keep the same order, with the
' combo box one place ahead because of its placeholder.
Imports System.Data.Odbc
Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

#Region "TabControl"

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Only the MonthWise tab does any work; choosing Input changes nothing, and each return to
        ' MonthWise reloads everything from scratch.
        If TabControl1.SelectedTab.Name = "Input" Then
        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then
            STartProgressBar()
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
                If Mon_Year = "" Then
                    MessageBox.Show("The active financial year could not be read.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
            End Try

            ' All four lists are emptied first so that switching back to this tab does not add the
            ' same names twice.
            Cbo_LedgerName1.Items.Clear()

            Chk_SelectLedger1.Items.Clear()
            lst.Clear()
            MySource.Clear()

            ' The placeholder sits at index 0, which is selected once loading ends.
            Cbo_LedgerName1.Items.Add("--Please Select Ledger Name--")
            Try
                Dim odbcconn As New OdbcConnection
                Dim dt As New DataTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit Excel process and 8 in a 64-bit one, so the DSN
                    ' of matching bitness is chosen. For any other size the empty connection above
                    ' stays, Open throws, and the outer Catch shows the error and skips loading
                    ' ledgers.
                    If IntPtr.Size = 4 Then
                        odbcconn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    ElseIf IntPtr.Size = 8 Then
                        odbcconn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    End If

                Catch ex As Exception
                End Try
                Dim strSQry As String = ""

                strSQry = "Select $Name as [Name] from ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors'"


                ' Open is outside the inner Try, so a failed connection goes straight to the outer
                ' Catch; once the connection is open, Finally closes it even if Fill throws.
                odbcconn.Open()
                Try
                    Dim odbcdata As New OdbcDataAdapter(strSQry, odbcconn)
                    odbcdata.Fill(dt)
                Finally
                    odbcconn.Close()
                End Try

                For Each row As DataRow In dt.Rows

                    ' A name already in the combo box is skipped, so each ledger appears once in
                    ' all three lists; with rows A, B, A only A and B are added.
                    If Cbo_LedgerName1.Items.Contains(row(0)) Then


                    Else
                        ' Null values and values equal to Nothing are dropped, as is any name
                        ' containing the profit and loss ledger's name.
                        If IsDBNull(row(0)) OrElse row(0) = Nothing Then
                        ElseIf row(0).ToString.Contains("Profit & Loss A/c") Then
                        Else
                            Chk_SelectLedger1.Items.Add(row(0))
                            Cbo_LedgerName1.Items.Add(row(0))
                            lst.Add(row(0))
                        End If
                    End If

                Next

                Try
                    MySource.AddRange(lst.ToArray())
                    Cbo_LedgerName1.AutoCompleteCustomSource = MySource
                    Cbo_LedgerName1.AutoCompleteMode = AutoCompleteMode.SuggestAppend
                    Cbo_LedgerName1.AutoCompleteSource = AutoCompleteSource.CustomSource
                Catch ex As Exception

                End Try

                ' Setting index 0 raises the combo box's SelectedIndexChanged, but the placeholder
                ' matches no list entry, so nothing gets checked.
                Cbo_LedgerName1.SelectedIndex = 0

            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
            ' This runs even after an error, because the outer Catch only shows the message.
            EndProgressBar()

        End If
    End Sub
#End Region

    Private Sub Cbo_LedgerName1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Cbo_LedgerName1.SelectedIndexChanged
        Try

            ' With no selection, SelectedItem is Nothing and ToString throws, which the empty
            ' Catch ignores. A matching entry is checked, but other entries keep their state, so
            ' picks made from the combo box add up.
            Dim _Itm_Name As String = Cbo_LedgerName1.SelectedItem.ToString
            For cnt As Integer = 0 To Chk_SelectLedger1.Items.Count - 1
                If _Itm_Name = Chk_SelectLedger1.Items.Item(cnt).ToString Then
                    Chk_SelectLedger1.SetItemCheckState(cnt, CheckState.Checked)
                    Chk_SelectLedger1.SetSelected(cnt, True)

                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Cbo_LedgerName1_KeyDown(sender As Object, e As KeyEventArgs) Handles Cbo_LedgerName1.KeyDown
        ' Closing the drop-down on every key press leaves the autocomplete suggestions as the only
        ' list shown while typing.
        Cbo_LedgerName1.DroppedDown = False

    End Sub

    Private Sub Chk_SelectAll1_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll1.CheckedChanged
        If Chk_SelectAll1.Checked = True Then
            SelectAll(Chk_SelectLedger1)
        Else
            UnSelectAll(Chk_SelectLedger1)
        End If
    End Sub

    Private Sub Chk_SelectLedger1_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles Chk_SelectLedger1.ItemCheck
        ' The new check state is applied only after ItemCheck returns, so the update is queued.
        BeginInvoke(New Action(Sub() Chk_SelectLedger1_SelectedIndexChanged(sender, EventArgs.Empty)))
    End Sub

    Private Sub Chk_SelectLedger1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Chk_SelectLedger1.SelectedIndexChanged
        ' Checking the first ledger (count 0 to 1) unchecks and disables the four party options.
        ' Unchecking the last one (count back to 0) enables them and checks them again, which
        ' overrides any earlier manual choice.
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
