' Loads the names of ledgers whose primary group is Bad Debts from a local Tally ODBC server on
' port 9000 into Ary_BadDebtorsLedgers, and shows any error in a message box.
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub BadDebts4Ledgers()
        Try
            ' Cleared first so repeated calls don't pile up duplicate names.
            Ary_BadDebtorsLedgers.Clear()
            Dim OdbcConn As New Odbc.OdbcConnection
            Dim DtTemp As New DataTable
            Dim strsql As String
            Dim AdpTemp As Odbc.OdbcDataAdapter
            ' Select Connection for Version Wise
            Dim ex As Exception
            Try
                ' The pointer size picks the 32-bit or 64-bit DSN to match the running process.
                If IntPtr.Size = 4 Then
                    OdbcConn = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    OdbcConn = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex
            End Try
            strsql = ""
            strsql = "Select $Name From Ledger Where $_PrimaryGroup = 'Bad Debts'"
            Try
                OdbcConn.Open()
                AdpTemp = New Odbc.OdbcDataAdapter(strsql, OdbcConn)
                AdpTemp.Fill(DtTemp)
            Finally
                ' Finally closes the connection even when Open or Fill throws.
                OdbcConn.Close()
            End Try
            For Each DrowTemp As DataRow In DtTemp.Rows
                ' Column 0 is $Name, the only selected column.
                Ary_BadDebtorsLedgers.Add(DrowTemp(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
