' Fills Ary_FixedAssetsSoldDuringYearLedgers with the name of every ledger whose primary group is
' Fixed Assets, read through the Tally ODBC driver on port 9000; the list is cleared first, so
' each call replaces its contents rather than appending.
Partial Public Class Frm_Audit_MISDetails
    Inherits Form

    Private Sub FixedAssetSoldDuringYear4Ledgers()

        Try
            ' To Clear List 
            Ary_FixedAssetsSoldDuringYearLedgers.Clear()

            'Declaration
            Dim odbcConnectionObject As New Odbc.OdbcConnection
            Dim ds_table As New DataTable
            Dim Query As String
            Dim odbcDataAdapter As Odbc.OdbcDataAdapter

            'Connection established
            Try
                ' Pointer size picks the DSN for the process bitness: 4 bytes means a 32-bit
                ' process and TallyODBC_9000, 8 bytes means 64-bit and TallyODBC64_9000.
                If IntPtr.Size = 4 Then
                    odbcConnectionObject = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    odbcConnectionObject = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Query = ""
            ' Only one column is selected, so row(0) in the loop below is the ledger name.
            Query = "Select $Name From Ledger Where $_PrimaryGroup = 'Fixed Assets'"

            ' Finally closes the connection even when Open or Fill throws, and the error still
            ' reaches the outer Catch.
            Try
                'Connection Open
                odbcConnectionObject.Open()

                'Data set Fill
                odbcDataAdapter = New Odbc.OdbcDataAdapter(Query, odbcConnectionObject)
                odbcDataAdapter.Fill(ds_table)
            Finally
                'Connection Close
                odbcConnectionObject.Close()
            End Try
            For Each row As DataRow In ds_table.Rows
                Ary_FixedAssetsSoldDuringYearLedgers.Add(row(0))
            Next
        Catch ex As Exception
            ' Throw without an argument passes the exception to the caller with its original stack
            ' trace.
            Throw
        End Try

    End Sub

End Class
