' Reloads Ary_SundryCreditorsLedgers with the names of ledgers whose primary group is Sundry
' Creditors, read over a local ODBC DSN picked by process bitness; every error is swallowed
' silently.
Imports System.Data.OleDb
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub SundryCreditors4Ledgers()
        Try
            Ary_SundryCreditorsLedgers.Clear()
            Dim cn As New Odbc.OdbcConnection
            Dim rsTAX As New System.Data.DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the loaded driver.
                If IntPtr.Size = 4 Then
                    cn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") ' For 32-bit
                ElseIf IntPtr.Size = 8 Then
                    cn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}") ' For 64-bit
                End If
            Catch ex As Exception

            End Try
            Dim sql As String = ""
            sql = "Select $Name From Ledger Where $_PrimaryGroup = 'Sundry Creditors'"

            Try
                cn.Open()
                Dim da As New Odbc.OdbcDataAdapter(sql, cn)
                da.Fill(rsTAX)
            Finally
                ' Runs even when Open or Fill throws.
                cn.Close()
            End Try
            For Each ro As DataRow In rsTAX.Rows
                ' Column 0 is the only selected field, $Name.
                Ary_SundryCreditorsLedgers.Add(ro(0))
            Next
        Catch ex As Exception

        End Try

    End Sub
End Class
