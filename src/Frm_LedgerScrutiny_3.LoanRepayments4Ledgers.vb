' Refills the form's Ary_LoansRepaymentsLedgers with the names of ledgers whose parent is 'Loans
' (Liability)', read through the Tally ODBC driver; any failure is shown in a message box.
Partial Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form


    Private Sub LoanRepayments4Ledgers()
        Try
            Dim objAdapter1 As Odbc.OdbcDataAdapter

            ' Cleared before querying, so if the connection or query fails the list is left empty
            ' rather than holding the previous results.
            Ary_LoansRepaymentsLedgers.Clear()


            '''''''''''''''''''''''''''''''''''''''Company Connectivity. Check address of Company details in odbc Connection...
            Dim objConnection As New Odbc.OdbcConnection

            Dim objDataTable As New DataTable


            Try
                ' A 4-byte pointer means a 32-bit process, which uses the 32-bit DSN; an 8-byte
                ' pointer selects the 64-bit DSN.
                If IntPtr.Size = 4 Then
                    objConnection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;" + "PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    objConnection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;" + "PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch objException As Exception

            End Try

            '''''''''''''''''''''''''''''''''''''''End Company Connectivity.
            Dim ReportQuery As String = ""


            ''''''''''''''Ledger__________________________________________________________________________________________________________


            ReportQuery = "Select $Name From Ledger Where $Parent = 'Loans (Liability)'"


            Try
                ' If Open or Fill throws, Finally still closes the connection and the exception
                ' reaches the outer handler.
                objConnection.Open()
                objAdapter1 = New Odbc.OdbcDataAdapter(ReportQuery, objConnection)
                objAdapter1.Fill(objDataTable)
            Finally
                objConnection.Close()
            End Try

            For Each objDataRow As DataRow In objDataTable.Rows
                ' Only column 0, the $Name value, is kept.
                Ary_LoansRepaymentsLedgers.Add(objDataRow(0))

            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
