' Fills the form's stock-item checklist with the name of every stock item read through the Tally
' ODBC driver on the local machine. Any failure shows one message telling the user to open Tally.
Imports Newtonsoft.Json
Imports System.Net.Security
Imports System.Data.Odbc
Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    Private Sub Load_StockItems()
        Try
            Dim OC_TallyLocalhost As New OdbcConnection()
            Dim dTable As DataTable = New DataTable
            Dim strQuery As String = ""

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the process; otherwise the connection keeps no connection string and Open
                ' throws.
                If IntPtr.Size = 4 Then
                    OC_TallyLocalhost = New OdbcConnection("DSN=TallyODBC_9000;" +
                                                 "PORT=9000;" +
                                                 "DRIVER=Tally ODBC Driver;" +
                                                 "SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    OC_TallyLocalhost = New OdbcConnection("DSN=TallyODBC64_9000;" +
                                                 "PORT=9000;" +
                                                 "DRIVER=Tally ODBC Driver;" +
                                                 "SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            strQuery = "Select $Name from StockItem"
            Dim ODA_Stock As OdbcDataAdapter = Nothing
            Try
                OC_TallyLocalhost.Open()
                ODA_Stock = New OdbcDataAdapter(strQuery, OC_TallyLocalhost)
                ODA_Stock.Fill(dTable)
            Finally
                ' This runs even when Fill throws, so the connection is released before the outer
                ' Catch shows its message.
                OC_TallyLocalhost.Close()
                If ODA_Stock IsNot Nothing Then ODA_Stock.Dispose()
                OC_TallyLocalhost.Dispose()
            End Try
            ' The list is cleared only after a successful read, so a failed read keeps the
            ' previous entries.
            Chlb_EM_StockItem.Items.Clear()

            For Each row As DataRow In dTable.Rows
                ' Column 0 is the only selected column, $Name.
                Chlb_EM_StockItem.Items.Add(row(0))
            Next

        Catch ex As Exception
            ' Every exception lands here, whatever its actual cause.
            EndProgressBar()
            MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
