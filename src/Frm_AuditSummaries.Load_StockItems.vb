' Reads every stock item name from a local Tally ODBC source on port 9000 and lists them in
' Chlb_EM_StockItem; any error is silently swallowed, leaving the list unchanged or partly filled.
Imports System.Data.Odbc

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub Load_StockItems()

        Try

            Dim cnODBC = New OdbcConnection()
            Dim dtgrp = New DataTable()
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, which picks the
                ' matching DSN.
                If IntPtr.Size = 4 Then
                    cnODBC = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    cnODBC = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim Str_Stock = "Select $Name from StockItem"
            cnODBC.Open()

            Try
                Dim Dlr_Stock_ As New OdbcDataAdapter(Str_Stock, cnODBC)
                Dlr_Stock_.Fill(dtgrp)
            Finally
                ' Runs even if Fill throws, so an opened connection is closed before the outer
                ' Catch swallows the error.
                cnODBC.Close()
            End Try

            Chlb_EM_StockItem.Items.Clear()
            For Each row As DataRow In dtgrp.Rows
                ' row(0) is the $Name column, the only one the query selects.
                Chlb_EM_StockItem.Items.Add(row(0))
            Next

        Catch ex As Exception

        End Try


    End Sub

End Class
