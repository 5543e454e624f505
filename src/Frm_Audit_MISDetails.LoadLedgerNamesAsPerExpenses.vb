' Fills the expense-ledger checklist from the ODBC data source. The query returns names from the
' direct and indirect expense groups, and each distinct, non-null name becomes a checklist item.
' The progress bar is started first and ended afterwards.
Imports System.Data.Odbc

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerNamesAsPerExpenses()
        Chk_SelectLedger.Items.Clear()
        GlobalVariable1.STartProgressBar()
        Try
            Dim TallyODBCConnection As New OdbcConnection
            Dim TallyLedgerDataTable As New DataTable()

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the process's bitness.
                If IntPtr.Size = 4 Then 'this is check vayse, OS CPU architecture. 08-02-2024
                    TallyODBCConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyODBCConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim QryTallyDatabase As String = ""
            QryTallyDatabase = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""Direct Expenses"" Or $_PrimaryGroup = ""Indirect Expenses"""

            TallyODBCConnection.Open()
            Try
                Dim da1 As New OdbcDataAdapter(QryTallyDatabase, TallyODBCConnection)
                da1.Fill(TallyLedgerDataTable)
            Finally
                TallyODBCConnection.Close()
                TallyODBCConnection.Dispose()
            End Try

            For Each dataRow As DataRow In TallyLedgerDataTable.Rows
                ' A name returned twice is added only once.
                If Chk_SelectLedger.Items.Contains(dataRow(0)) Then
                    Continue For
                End If
                ' DBNull values, and values that compare equal to Nothing, are skipped.
                If IsDBNull(dataRow(0)) OrElse dataRow(0) = Nothing Then
                    Continue For
                End If
                Chk_SelectLedger.Items.Add(dataRow(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' Runs after both success and a reported error.
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
