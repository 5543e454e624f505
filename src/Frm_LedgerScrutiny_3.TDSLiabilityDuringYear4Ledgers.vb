' Replaces the contents of Ary_TDSLiabilityDuringYearLedgers with the names of ledgers containing
' 'TDS', read from a local Tally ODBC source on port 9000. Any error is shown in a message box.
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form



    Private Sub TDSLiabilityDuringYear4Ledgers()
        Try
            Ary_TDSLiabilityDuringYearLedgers.Clear()
            Dim Mydatasource As New Data.Odbc.OdbcConnection()
            Dim MyTable As New DataTable
            Try
                ' Pointer size chooses the 32-bit or 64-bit DSN; if neither matches, the
                ' connection has no connection string, so Open throws and the outer handler
                ' reports it.
                If IntPtr.Size = 4 Then
                    Mydatasource = New Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Mydatasource = New Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim MysqlQuery As String = ""
            MysqlQuery = ""
            MysqlQuery = "Select $Name From Ledger Where $Name Contains 'TDS'"
            Try
                Mydatasource.Open()
                Dim da As New Odbc.OdbcDataAdapter(MysqlQuery, Mydatasource)
                da.Fill(MyTable)
            Finally
                ' Closing in Finally releases the connection even when Fill fails.
                Mydatasource.Close()
            End Try
            For Each r As DataRow In MyTable.Rows
                Ary_TDSLiabilityDuringYearLedgers.Add(r(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
