' Fetches from a local Tally ODBC source the names of ledgers whose primary group contains
' 'Capital Account' and refills Ary_CrCapitalAcct4Ledegrs with them; any failure is reported in a
' message box.
Imports System.Data.Odbc

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub CreditsCapitalAccountWithoutCash4Ledgers()
        Try
            ' Cleared first so repeated calls don't accumulate duplicate names.
            Ary_CrCapitalAcct4Ledegrs.Clear()

            Dim Con1 As New Odbc.OdbcConnection
            Dim da1 As OdbcDataAdapter
            Dim dt1 As DataTable
            Dim Qry As String
            dt1 = New DataTable
            Try
                ' The DSN follows process bitness: 4-byte pointers mean 32-bit, 8-byte mean
                ' 64-bit.
                If IntPtr.Size = 4 Then
                    Con1 = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Con1 = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Qry = ""
            Qry = "Select $Name From Ledger Where $_PrimaryGroup Contains 'Capital Account'"
            Con1.Open()
            Try
                da1 = New OdbcDataAdapter(Qry, Con1)
                da1.Fill(dt1)
            Finally
                ' Closing in Finally releases the connection even if Fill throws.
                Con1.Close()
            End Try

            For Each dt1Row As DataRow In dt1.Rows
                ' Column 0 holds the single selected $Name field.
                Ary_CrCapitalAcct4Ledegrs.Add(dt1Row(0))
            Next
        Catch ex As Exception
            MessageBox.Show("Capital account ledgers could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
