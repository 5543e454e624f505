' Fills the ledger checklist with debtor ledgers that have a positive closing balance, read over
' ODBC from a local source on port 9000. A data adapter loads the query result into a table, then
' rows are filtered before being added; any error is shown in a message box.
Imports System.Data.Odbc

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

#Region "Functions"

    Private Sub LoadLedgerNamesAsPerAdvancesForCustomer()
        Chk_SelectLedger.Items.Clear()

        GlobalVariable1.STartProgressBar()
        Try
            Dim TCP As New OdbcConnection

            Dim LedgersDT As New DataTable
            Try
                ' A 4-byte pointer means a 32-bit process and picks the 32-bit DSN; 8 picks the
                ' 64-bit one.
                If IntPtr.Size = 4 Then
                    TCP = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TCP = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try


            Dim QueryString As String = ""

            QueryString = "Select $Name as [Name], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And $_ClosingBalance > 0"

            ' Opened outside the inner Try, so Close only runs after a successful open.
            TCP.Open()
            Try

                Dim LedgerDA As New OdbcDataAdapter(QueryString, TCP)

                LedgerDA.Fill(LedgersDT)

            Finally
                TCP.Close()
            End Try

            For Each ROW As DataRow In LedgersDT.Rows
                ' Skips names already listed, so repeated names appear once.
                If Chk_SelectLedger.Items.Contains(ROW(0)) Then
                    Continue For
                End If
                If IsDBNull(ROW(0)) OrElse ROW(0) = Nothing Then
                    Continue For
                End If
                ' Skips balances whose text holds a minus sign, such as "-250.00".
                If ROW(1).ToString.Contains("-") Then
                    Continue For
                End If
                Chk_SelectLedger.Items.Add(ROW(0))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Errors above are caught, so the progress bar is stopped even when loading fails.
        GlobalVariable1.EndProgressBar()


    End Sub


#End Region

End Class
