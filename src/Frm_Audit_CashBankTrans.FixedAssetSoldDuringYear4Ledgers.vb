' Reads the names of ledgers whose primary group is Fixed Assets from a local Tally ODBC source on
' port 9000 into Ary_FixedAssetsSoldDuringYearLedgers, showing a message box if anything fails.
Imports System.Data
Imports System.Data.Odbc
Imports System.Math
Imports System.Array
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub FixedAssetSoldDuringYear4Ledgers()
        Try
            ' Cleared first so repeated calls do not pile up duplicate names.
            Ary_FixedAssetsSoldDuringYearLedgers.Clear()

            Dim Dbc As New OdbcConnection
            Dim HTTP_Dt As New DataTable
            Dim Str_HTTP As String
            Dim Da_HTTP As OdbcDataAdapter

            Try
                ' The DSN must match the process bitness, so IntPtr.Size picks the 32-bit or
                ' 64-bit source.
                If IntPtr.Size = 4 Then
                    Dbc = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Dbc = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Str_HTTP = ""
            Str_HTTP = "Select $Name From Ledger Where $_PrimaryGroup = 'Fixed Assets'"
            Dbc.Open()
            Try
                Da_HTTP = New OdbcDataAdapter(Str_HTTP, Dbc)
                Da_HTTP.Fill(HTTP_Dt)
            Finally
                ' Closing in Finally releases the connection even when Fill throws.
                Dbc.Close()
            End Try
            For Each XT_dr As DataRow In HTTP_Dt.Rows
                ' Only the first column, the ledger name, is kept.
                Ary_FixedAssetsSoldDuringYearLedgers.Add(XT_dr(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("Fixed asset ledgers could not be read: " & ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End Try
    End Sub

End Class
