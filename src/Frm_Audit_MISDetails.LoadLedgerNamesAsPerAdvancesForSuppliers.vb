' Fills the Chk_SelectLedger checklist with supplier ledgers whose closing balance is negative,
' read over ODBC from a local data source on port 9000. The method clears the list, picks a
' connection by process bitness, fills a DataTable from one query, then adds each distinct,
' non-empty name whose balance text is negative, with the global progress bar started before and
' ended after.
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerNamesAsPerAdvancesForSuppliers()
        Chk_SelectLedger.Items.Clear()
        Dim MyDataSet As DataTable
        Dim MyOdbcDataAdapter As System.Data.Odbc.OdbcDataAdapter
        Dim MySelectQuery As String
        Dim MyODBCConnection As System.Data.Odbc.OdbcConnection
        GlobalVariable1.STartProgressBar()
        Try

            MyODBCConnection = New System.Data.Odbc.OdbcConnection
            MyDataSet = New DataTable

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each bitness
                ' gets its own DSN.
                If System.IntPtr.Size = 4 Then
                    MyODBCConnection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf System.IntPtr.Size = 8 Then
                    MyODBCConnection = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            MySelectQuery = ""
            MySelectQuery = "Select $Name as [Name], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Creditors' And $_ClosingBalance < 0"
            MyODBCConnection.Open()

            MyOdbcDataAdapter = New System.Data.Odbc.OdbcDataAdapter(MySelectQuery, MyODBCConnection)
            MyOdbcDataAdapter.Fill(MyDataSet)
            MyODBCConnection.Close()

            For Each Dtrow As DataRow In MyDataSet.Rows
                If Chk_SelectLedger.Items.Contains(Dtrow(0)) Then
                    Continue For
                End If
                If IsDBNull(Dtrow(0)) OrElse Dtrow(0) = Nothing Then Continue For
                ' A balance such as -1500 is added; 1500 is skipped.
                If Dtrow(1).ToString.Contains("-") Then
                    Chk_SelectLedger.Items.Add(Dtrow(0))
                End If
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Closes the connection even when Open or Fill throws.
            If MyODBCConnection IsNot Nothing Then MyODBCConnection.Close()
        End Try
        GlobalVariable1.EndProgressBar()
    End Sub

End Class
