' Fills Ary_GSTLiabilities4Ledgers with the names of ledgers whose primary group is 'Duties &
' Taxes' and whose name contains 'GST', read through a local ODBC data source on port 9000. Any
' error is shown in a message box.
Imports System.Data.Odbc
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports iTextSharp.text.xml

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form
    Private Sub GSTLiabilities4Ledgers()
        Try
            ' Cleared first, so any failure below, which the outer Try shows, leaves the list
            ' empty rather than stale.
            Me.Ary_GSTLiabilities4Ledgers.Clear()
            Dim ODBCCon As Odbc.OdbcConnection = New Odbc.OdbcConnection
            Dim dt As DataTable = New DataTable

            Try
                ' The DSN follows process bitness: a pointer size of 4 means a 32-bit process and
                ' 8 means 64-bit. Any other size keeps the blank connection, so Open below throws
                ' and the outer handler reports it.
                If IntPtr.Size = 4 Then
                    ODBCCon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBCCon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim SQL_Query As String = ""

            SQL_Query = "Select $Name From Ledger Where $_PrimaryGroup = 'Duties & Taxes' And $Name Contains 'GST'"

            ODBCCon.Open()
            ' Finally closes the connection even when Fill throws, and that exception still
            ' reaches the outer handler.
            Try
                Dim Odbc As Odbc.OdbcDataAdapter = New Odbc.OdbcDataAdapter(SQL_Query, ODBCCon)
                Odbc.Fill(dt)
            Finally
                ODBCCon.Close()
            End Try

            For Each dr As DataRow In dt.Rows
                ' Column 0 is the single selected $Name field, added in row order.
                Me.Ary_GSTLiabilities4Ledgers.Add(dr(0))
            Next


        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub


End Class
