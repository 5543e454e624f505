' Fills Ary_SalaryPayableLedgers with the names of ledgers whose parent contains 'Salary Payable',
' read through the Tally ODBC driver on port 9000.
Imports WINCER_PF.Utility
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.Media
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

#Region " Local Variable Declaration   "

#End Region

#Region "FUNCTIONS/PROCEDURES"

    Private Sub LongPendingSalaryPayable4Ledgers()
        Try
            ' Clearing first makes each call replace the list instead of appending duplicates.
            Ary_SalaryPayableLedgers.Clear()
            Dim Con1 As New Odbc.OdbcConnection
            Dim Dt_Ledger As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, choosing the
                ' matching DSN.
                If IntPtr.Size = 4 Then
                    Con1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Con1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim Str_Qry As String = ""
            Str_Qry = "Select $Name From Ledger Where $Parent Contains 'Salary Payable'"

            Try
                Con1.Open()
                Dim da As New Odbc.OdbcDataAdapter(Str_Qry, Con1)
                da.Fill(Dt_Ledger)
            Finally
                ' Closes the connection even if Open or Fill throws, before the outer Catch runs.
                Con1.Close()
            End Try

            For Each ro As DataRow In Dt_Ledger.Rows
                ' Stores only the first column, the ledger name, in query order.
                Ary_SalaryPayableLedgers.Add(ro(0))
            Next
        Catch ex As Exception
            ' Errors are shown to the user, not rethrown.
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
#End Region

End Class
