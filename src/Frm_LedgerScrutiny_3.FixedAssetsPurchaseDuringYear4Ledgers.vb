' Gathers the names of every ledger whose primary group is 'Fixed Assets' from a local Tally ODBC
' source into the form's list Ary_FixedAssetsPurchasedDuringYearLedgers. The connection string is
' chosen by process bitness, the query fills a DataTable, and each row's first column is appended
' to the list.
Imports System.Data.Odbc

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region "Fixed Assets Purchase during year"
    Private Sub FixedAssetsPurchaseDuringYear4Ledgers()
        Try
            ' Rebuilt from scratch on each call; any failure below is shown and leaves the list
            ' empty.
            Ary_FixedAssetsPurchasedDuringYearLedgers.Clear()
            Dim odbcCon As New OdbcConnection
            Dim dt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which selects the
                ' matching DSN.
                If IntPtr.Size = 4 Then
                    odbcCon = New OdbcConnection("DSN=TallyODBC_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    odbcCon = New OdbcConnection("DSN=TallyODBC64_9000;" & "PORT=9000;" & "DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim Query As String = ""
            Query = "Select $Name From Ledger Where $_PrimaryGroup = 'Fixed Assets'"

            odbcCon.Open()
            Try
                Dim adapter As New OdbcDataAdapter(Query, odbcCon)
                adapter.Fill(dt)
            Finally
                ' Runs even when Fill throws, and the exception still reaches the outer handler.
                odbcCon.Close()
            End Try
            For Each dr As DataRow In dt.Rows
                ' Column 0 is $Name, the only column selected.
                Ary_FixedAssetsPurchasedDuringYearLedgers.Add(dr(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Sub

#End Region

End Class
