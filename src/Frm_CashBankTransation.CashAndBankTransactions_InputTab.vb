' Builds cash and bank transaction reports in Excel from a form whose Load handler pre-fills the
' date pickers and year boxes. The OK handler picks a report routine from the selected tab and
' radio buttons, and wraps the run with Excel alerts and screen updating turned off. The input-tab
' routine refreshes ledger names, then runs the voucher or ledger report, then the optional
' summary, and finally deletes a temporary sheet. That sheet is deleted on both the success and
' the failure path, and the progress bar is always closed.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

#Disable Warning IDE1006 ' Naming Styles
    Private Sub Frm_CashBankTransation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
#Enable Warning IDE1006 ' Naming Styles
        ' The quick tip text depends on the add-in's selection state, and this runs before the
        ' Try, so it is set even if date setup fails.
        If TCAAT_Pro_SelectState = True Then
            QuickTip = "Cash And Bank"
        Else
            QuickTip = "Daybook - Cash & Bank Transactions"
        End If

        Try
            Dim CurrentFinancialYear As Integer
            ' Months before July count toward the year ending next March. In June,
            ' CurrentFinancialYear is the current year, so the range runs from April 1 of last
            ' year to March 31 of this year. In July or later, the range runs from April 1 of this
            ' year to March 31 of next year.
            If DateTime.Today.Month < 7 Then
                CurrentFinancialYear = DateTime.Today.Year
            Else
                CurrentFinancialYear = DateTime.Today.Year + 1
            End If

            Dim StDate As New Date(CurrentFinancialYear - 1, 4, 1)
            Dim EnDate As New Date(CurrentFinancialYear, 3, 31)

            'Inputs Tab
            Dtp_StartDate.Value = StDate
            Dtp_EndDate.Value = EnDate

            Dtp_StartDate_CT.Value = StDate
            Dtp_EndDate_CT.Value = EnDate

            Dtp_StartDate_BT.Value = StDate
            Dtp_EndDate_BT.Value = EnDate

            ' The opening and closing balance groups start hidden on all three sub-tabs.
            Grp_OBCB.Visible = False
            Grp_OBCB_CT.Visible = False
            Grp_OBCB_BT.Visible = False
            ' Each lookup has its own Try, so a failure in the start lookup does not skip the end
            ' lookup or the ledger load.
            Try
                GettingActiveFinYearStart()
            Catch ex As Exception
            End Try
            Try
                GettingActiveFinYearEnd()
            Catch ex As Exception
            End Try
            Txt_FinYear_MW_CashBank.Text = Mon_Year
            Txt_FinYear_MW1_Bank.Text = Mon_Year
            Txt_FinYear_MW2_Cash.Text = Mon_Year
            Try
                LoadLedger()
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' This runs outside the outer Try, so the primary group list always holds exactly "Cash"
        ' after Load, even if setup failed.
        Ary_PrimaryGroupLedgers.Clear()
        Ary_PrimaryGroupLedgers.Add("Cash")
    End Sub
#Disable Warning IDE1006 ' Naming Styles
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
#Enable Warning IDE1006 ' Naming Styles

        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "CashAndBankTransactions.html")
        Catch ex As Exception
        End Try
    End Sub

#Disable Warning IDE1006 ' Naming Styles
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
#Enable Warning IDE1006 ' Naming Styles
        ' Alerts and screen updating are turned off for the whole run, and Finally turns them back
        ' on on every path.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Try
        If TabControl1.SelectedTab.Name = "Input" Then  ''if input tab select
            CashAndBankTransactions_InputTab()
        ElseIf TabControl1.SelectedTab.Name = "MonthWise" Then
            If Rb_CashBankTransactions_MW.Checked = True Then
                FinYearStarting = Txt_FinYear_MW_CashBank.Text
                ' FinYearEnding is derived from the textbox by implicit conversion: a year of 2023
                ' gives 2024. Non-numeric text throws, the message box shows the error, and
                ' Me.Close is skipped, so the form stays open.
                FinYearEnding = FinYearStarting + 1
                CashAndBankTransactions_MonthwiseTab()
            ElseIf Rb_CashTransactions_MW.Checked = True Then
                FinYearStarting = Txt_FinYear_MW2_Cash.Text
                FinYearEnding = FinYearStarting + 1
                CashTransactions_MonthwiseTab()
            ElseIf Rb_BankTransactions_MW.Checked = True Then
                FinYearStarting = Txt_FinYear_MW1_Bank.Text
                FinYearEnding = FinYearStarting + 1
                BankTransactions_MonthwiseTab()
            End If

        End If
        ' If the MonthWise tab has no radio button checked, nothing runs and the form still
        ' closes.
        Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try
    End Sub
    Private Sub CashAndBankTransactions_InputTab()
        STartProgressBar()
        Dim wsSTName As String
        Try
            ' Ledger names are refreshed before any report branch uses them.
            Master_LedgerNames()
            If Rb_CashBankTransactions.Checked = True Then
                If Rb_Vouchers.Checked = True Then
                    CashBankBook()
                ElseIf Rb_Ledgers.Checked = True Then
                    Try
                        ' In ledger mode every item is checked first, so the list built next
                        ' always holds all ledgers of the group, not the user's picks.
                        For i As Integer = 0 To Chk_Grpledger.Items.Count - 1
                            Chk_Grpledger.SetItemChecked(i, True)
                        Next
                    Catch ex As Exception
                    End Try

                    Try
                        Ary_Extract_SelectedLedgerName.Clear()
                        For i As Integer = 0 To Chk_Grpledger.CheckedItems.Count - 1
                            Ary_Extract_SelectedLedgerName.Add(Chk_Grpledger.CheckedItems(i).ToString)
                        Next

                    Catch ex As Exception
                    End Try
                    ListOfLedgersDetails4Ledgers()
                End If
                ' Summary errors are reported here, so the temporary sheet is still deleted
                ' afterwards.
                Try
                    If Chk_CashBank_Summary.Checked = True Then
                        CashBank_TransactionSummary()
                    End If
                Catch ex As Exception
                    MsgBox("Summary could not be generated: " & ex.Message)
                End Try

            ElseIf Rb_BankTransactions.Checked = True Then
                If Rb_Vouchers.Checked = True Then
                    BankTransactions_Code()
                ElseIf Rb_Ledgers.Checked = True Then
                    Try
                        For i As Integer = 0 To Chk_Grpledger_BT.Items.Count - 1
                            Chk_Grpledger_BT.SetItemChecked(i, True)
                        Next
                    Catch ex As Exception
                    End Try

                    Try
                        Ary_Extract_SelectedLedgerName.Clear()
                        For i As Integer = 0 To Chk_Grpledger_BT.CheckedItems.Count - 1
                            Ary_Extract_SelectedLedgerName.Add(Chk_Grpledger_BT.CheckedItems(i).ToString)
                        Next

                    Catch ex As Exception
                    End Try
                    ListOfLedgersDetails4Ledgers()
                End If
                Try
                    If Chk_Bank_Summary.Checked = True Then
                        CashBank_TransactionSummary()
                    End If
                Catch ex As Exception
                    MsgBox("Summary could not be generated: " & ex.Message)
                End Try

            ElseIf Rb_CashTransactions.Checked = True Then
                If Rb_Vouchers.Checked = True Then
                    CashTransactions_Code()
                ElseIf Rb_Ledgers.Checked = True Then
                    ' The cash ledger report always uses the single ledger "Cash" and skips the
                    ' checklist.
                    Ary_Extract_SelectedLedgerName.Clear()
                    Ary_Extract_SelectedLedgerName.Add("Cash")
                    ListOfLedgersDetails4Ledgers()
                End If
                Try
                    If Chk_Cash_Summary.Checked = True Then
                        CashBank_TransactionSummary()
                    End If
                Catch ex As Exception
                    MsgBox("Summary could not be generated: " & ex.Message)
                End Try

            End If
            ''to delete new ledger is entered then code
            Try
                ' Alerts stay off so Excel does not ask for confirmation before deleting the
                ' sheet. If no sheet has that name, the empty Catch ignores the error.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                wsSTName = Trans_Deleted_ShtName1
                Globals.ThisAddIn.Application.Sheets(wsSTName).Delete
            Catch ex As Exception
            End Try
        Catch ex As Exception
            ' The temporary sheet is also removed when the report fails. This delete has its own
            ' Try, so a missing sheet is ignored.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            wsSTName = Trans_Deleted_ShtName1
            Try
                Globals.ThisAddIn.Application.Sheets(wsSTName).Delete
            Catch exDel As Exception
            End Try
        End Try
        ' This runs after the Try on both paths. Because the outer Catch swallows report errors,
        ' cmdOK_Click sees no exception and closes the form.
        EndProgressBar()
    End Sub

End Class
