' Fills Ary_LongPendingStaffAdvancesLedgers with the names of ledgers under the 'Staff Advances'
' group, queried over ODBC from a local Tally source on port 9000.
Imports System.Data.Odbc
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub LongPendingStaffAdvances4Ledgers()
        Try
            ' Cleared first, so each call replaces the list rather than appending to it.
            Ary_LongPendingStaffAdvancesLedgers.Clear()
            Dim ODBC_Connect As New OdbcConnection
            Dim dt As DataTable = New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks the
                ' matching DSN.
                If IntPtr.Size = 4 Then
                    ODBC_Connect = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBC_Connect = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If


            Catch ex As Exception
            End Try
            Dim qry As String = ""
            qry = ""
            qry = "Select $Name From Ledger Where $Parent = 'Staff Advances'"
            ODBC_Connect.Open()
            Try
                Dim da As New OdbcDataAdapter(qry, ODBC_Connect)
                da.Fill(dt)
            Finally
                ' This close runs even when Fill throws, and the outer Catch then shows the error.
                ODBC_Connect.Close()
            End Try
            For Each dr As DataRow In dt.Rows
                ' Only the first column, $Name, is kept, and an empty result leaves the list
                ' empty.
                Ary_LongPendingStaffAdvancesLedgers.Add(dr(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
