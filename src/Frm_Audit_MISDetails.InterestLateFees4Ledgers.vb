' Refills Ary_InterestLateFeeLedgers with the names of Tally ledgers whose names contain
' "Interest" or "Fee". It reads them over ODBC, choosing the data source that matches the
' process's bitness.
Imports System.Data.Odbc
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.Office.Interop
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub InterestLateFees4Ledgers()
        Try
            ' Clearing first means repeated calls replace the list rather than appending
            ' duplicates.
            Ary_InterestLateFeeLedgers.Clear()
            Dim TallyConnection As New OdbcConnection
            Dim TallyDatatable As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one.
                If IntPtr.Size = 4 Then 'If the application is 32-Bit then below connection is used, if it is 64-Bit, another connection is used
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try


            Dim Query As String = ""

            ' Contains matches a substring, so a ledger named "Late Fees" is also picked up.
            Query = "Select $Name From Ledger Where $Name Contains 'Interest' Or $Name Contains 'Fee'"

            TallyConnection.Open()
            Try
                Dim TallyDataAdapter As New OdbcDataAdapter(Query, TallyConnection)
                TallyDataAdapter.Fill(TallyDatatable)
            Finally
                ' Runs even when Fill throws, so the connection is never left open.
                TallyConnection.Close()
            End Try
            For Each row As DataRow In TallyDatatable.Rows
                ' Column 0 is $Name, the only field selected.
                Ary_InterestLateFeeLedgers.Add(row(0))
            Next
        Catch ex As Exception
            ' Rethrows with the original stack trace for the caller to handle.
            Throw
        End Try
    End Sub
End Class
