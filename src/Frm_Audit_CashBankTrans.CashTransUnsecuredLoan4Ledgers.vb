' Fetches, through the local Tally ODBC driver, the names of ledgers whose parent contains
' 'Unsecured Loan', and refills the form's list Ary_CashTransUnsecuredLoan4Ledgers with them, one
' entry per returned row.
Imports System.Data.Odbc
Imports Microsoft.VisualBasic.ApplicationServices
Imports Newtonsoft.Json

Partial Public Class Frm_Audit_CashBankTrans
    Inherits Form

    ''' <summary>
    ''' Any error leaves the list empty or partly filled, and is reported.
    ''' </summary>
    Private Sub CashTransUnsecuredLoan4Ledgers()
        Try

            ' Clearing first keeps repeated calls from piling up duplicate names.
            Ary_CashTransUnsecuredLoan4Ledgers.Clear()
            Dim config As New Odbc.OdbcConnection
            Dim dt As New DataTable
            Try
                ' IntPtr.Size is 8 in a 64-bit process and 4 in a 32-bit one, so the DSN that
                ' matches the running process is picked.
                If (8 = IntPtr.Size) Then
                    config = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (4 = IntPtr.Size) Then
                    config = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim qry As String = ""
            qry = "Select $Name From Ledger Where $Parent Contains 'Unsecured Loan'"
            config.Open()
            Try
                Dim dw As New Odbc.OdbcDataAdapter(qry, config)
                dw.Fill(dt)
            Finally
                ' Finally closes the connection even when Fill throws.
                config.Close()
            End Try

            For Each dr As DataRow In dt.Rows
                ' Column 0 is $Name, the only field selected.
                Ary_CashTransUnsecuredLoan4Ledgers.Add(dr(0))
            Next

        Catch ex As Exception
            MessageBox.Show("Unsecured loan ledgers could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
