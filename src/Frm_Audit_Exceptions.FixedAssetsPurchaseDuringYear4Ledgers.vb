' Refreshes a shared list with the name of each ledger whose primary group is Fixed Assets, read
' over ODBC from a local Tally server. The list is cleared first and every error is swallowed, so
' a failed read leaves it empty or partial.
Imports System.Data.Odbc
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub FixedAssetsPurchaseDuringYear4Ledgers()
        Try
            Ary_FixedAssetsPurchasedDuringYearLedgers.Clear()
            Dim Tally_Connection As New OdbcConnection
            Dim Ds_Group As New DataTable
            Try
                ' A 4-byte pointer means a 32-bit process and 8 means a 64-bit one; each uses its
                ' own DSN.
                If System.IntPtr.Size = 4 Then
                    Tally_Connection = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=" & _
    "Tally ODBC Driver;SERVER={(local)}")
                ElseIf System.IntPtr.Size = 8 Then
                    Tally_Connection = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=" & _
"Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim query As String = ""
            Dim adp_Group As OdbcDataAdapter
            query = "Select $Name From Ledger Where $_PrimaryGroup = 'Fixed Assets'"
            Tally_Connection.Open()
            Try
                adp_Group = New OdbcDataAdapter(query, Tally_Connection)
                adp_Group.Fill(Ds_Group)
            Finally
                ' This runs even if Fill throws, so a failed Fill doesn't leave the connection
                ' open.
                Tally_Connection.Close()
            End Try
            For Each Row As DataRow In Ds_Group.Rows
                ' Column 0 is $Name, the only selected field.
                Ary_FixedAssetsPurchasedDuringYearLedgers.Add(Row.Item(0))
            Next
        Catch ex As Exception

        End Try
    End Sub
End Class
