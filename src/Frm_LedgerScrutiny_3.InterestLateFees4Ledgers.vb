' Fills the form's Ary_InterestLateFeeLedgers list with the names of Tally ledgers whose names
' contain "Interest" or "Fee", read through a local Tally ODBC connection on port 9000.
Imports System.Data.Odbc
Imports System.Runtime.InteropServices

Imports T_CAAT.MasterData
Imports T_CAAT.ClsMain.Temp

Imports System.Data.SqlClient

Partial Public Class Frm_LedgerScrutiny_3
    Inherits Form

    Private Sub InterestLateFees4Ledgers()
        Try
            ' Clearing first means that if anything below fails, the list ends up empty rather
            ' than keeping earlier names.
            Ary_InterestLateFeeLedgers.Clear()

            Dim Tally_Odbc As New OdbcConnection
            Dim Tly_dt As New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the process bitness.
                If IntPtr.Size = 4 Then
                    Tally_Odbc = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Tally_Odbc = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim Sql_Text As String = ""
            Sql_Text = "Select $Name From Ledger Where $Name Contains 'Interest' Or $Name Contains 'Fee'"
            Tally_Odbc.Open()
            Try
                Dim Tly_Da As New OdbcDataAdapter(Sql_Text, Tally_Odbc)
                Tly_Da.Fill(Tly_dt)
            Finally
                ' Closing in Finally releases the connection even when Fill throws.
                Tally_Odbc.Close()
            End Try
            For Each Tly_Dr As DataRow In Tly_dt.Rows
                ' Only column 0, the ledger name, is kept.
                Ary_InterestLateFeeLedgers.Add(Tly_Dr(0))
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub


End Class
