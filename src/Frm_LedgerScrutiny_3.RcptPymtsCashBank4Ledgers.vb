' Fills Ary_RcptPymtsCashBankLedgers with ledger names queried from Tally over ODBC, then appends
' "Cash" as the last entry.
Imports System.Data.Odbc
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub RcptPymtsCashBank4Ledgers()
        Try
            ' Clearing first means repeated calls rebuild the list instead of appending
            ' duplicates.
            Ary_RcptPymtsCashBankLedgers.Clear()

            Dim odbcCon As New OdbcConnection
            Dim dtTallyLedger As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the process bitness.
                If IntPtr.Size = 4 Then
                    odbcCon = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    odbcCon = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim sSQL1 As String = ""
            sSQL1 = "Select $Name From Ledger Where $_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c' And $_ThisYearBalance > 0"
            odbcCon.Open()
            Try
                Dim odbcCmd As New OdbcDataAdapter(sSQL1, odbcCon)
                odbcCmd.Fill(dtTallyLedger)
            Finally
                ' Finally closes the connection even when Fill throws.
                odbcCon.Close()
            End Try
            For Each dtLedger As DataRow In dtTallyLedger.Rows
                ' Only the first column, the ledger name, is kept.
                Ary_RcptPymtsCashBankLedgers.Add(dtLedger.Item(0))
            Next
        Catch ex As Exception
            ' On any failure the list keeps whatever names were added before the error.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
        ' Because this is outside the Try, "Cash" is added on success and on error alike.
        Ary_RcptPymtsCashBankLedgers.Add("Cash")
    End Sub

End Class
