' Builds the bank part of the month-wise ledger options, where radio buttons choose which option
' group is visible and whether ledger selection is limited to specific ledgers. Choosing bank
' transactions clears the bank ledger checklist and refills it through Load_LedgersForBank. That
' method reads ledger names from a local ODBC data source. The select-all checkboxes pass their
' checklist to SelectAll or UnSelectAll.
Imports System.Data.Odbc
Partial Public Class Frm_CashBankTransation
    Inherits System.Windows.Forms.Form

    Private Sub Chk_SelectAll_MW2_Cash_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll_MW2_Cash.CheckedChanged
        If Chk_SelectAll_MW2_Cash.Checked = True Then
            SelectAll(Chk_Grpledger_MW2_Cash)
        Else UnSelectAll(Chk_Grpledger_MW2_Cash)
        End If
    End Sub

    Private Sub Rb_BankTransactions_MW_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_BankTransactions_MW.CheckedChanged
        If Rb_BankTransactions_MW.Checked = True Then
            Grp_CashBankTransations_MW.Visible = False
            Grp_BankTransactions_MW.Visible = True
            Grp_CashTransactions_MW.Visible = False
            Try
                ' The list is cleared before reloading so names from an earlier load do not stay;
                ' any exception from the clear or the load is swallowed here with no message.
                Chk_Grpledger_MW1_Bank.Items.Clear()
                Load_LedgersForBank()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Rb_SL_All_MW1_Bank_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SL_All_MW1_Bank.CheckedChanged
        If Rb_SL_All_MW1_Bank.Checked = True Then
            Chk_Grpledger_MW1_Bank.Visible = False
            Chk_SelectAll_MW1_Bank.Visible = False
        End If
    End Sub

    Private Sub Rb_SL_Specific_MW1_Bank_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_SL_Specific_MW1_Bank.CheckedChanged
        If Rb_SL_Specific_MW1_Bank.Checked = True Then
            Chk_Grpledger_MW1_Bank.Visible = True
            Chk_SelectAll_MW1_Bank.Visible = True
            ' Setting Checked raises Chk_SelectAll_MW1_Bank_CheckedChanged only if it was
            ' previously unchecked, so SelectAll runs only in that case.
            Chk_SelectAll_MW1_Bank.Checked = True
        End If
    End Sub

    Private Sub Chk_SelectAll_MW1_Bank_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_SelectAll_MW1_Bank.CheckedChanged
        If Chk_SelectAll_MW1_Bank.Checked = True Then
            SelectAll(Chk_Grpledger_MW1_Bank)
        Else UnSelectAll(Chk_Grpledger_MW1_Bank)
        End If
    End Sub

    Private Sub Load_LedgersForBank()
        Try
            Dim Con1 As New Odbc.OdbcConnection()
            Dim tb1 As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which selects the
                ' matching DSN. For any other size, Con1 keeps no connection string and Open fails
                ' into the outer Catch.
                If IntPtr.Size = 4 Then
                    Con1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Con1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim Qy1 As String
            ' Only ledgers whose primary group is one of the two bank groups are returned, in the
            ' Name column read below as dr(0).
            Qy1 = "Select $Name as [Name] From ListofAllLedgers Where $_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c'"
            Try
                Con1.Open()
                Dim da As New OdbcDataAdapter(Qy1, Con1)
                da.Fill(tb1)
                Con1.Close()
            Finally
                ' The connection is disposed even when Open or Fill throws, and the exception
                ' still reaches the outer Catch.
                Con1.Dispose()
            End Try

            For Each dr As DataRow In tb1.Rows
                ' This skips names already in the checklist, so duplicate rows add one entry each.
                If Chk_Grpledger_MW1_Bank.Items.Contains(dr(0)) Then
                    Continue For
                Else
                    If dr(0) = Nothing Then Continue For
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    Else
                        Chk_Grpledger_MW1_Bank.Items.Add(dr(0))
                    End If

                End If
            Next

        Catch ex As Exception
            ' Any failure is shown to the user, and the checklist keeps whatever entries were
            ' added before the error.
            MsgBox(ex.Message)
        End Try

    End Sub
End Class
