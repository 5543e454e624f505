' Fills Ary_InvestmentHavingCash4Ledgers with names of ledgers whose primary group contains
' 'Investment', read from Tally over ODBC, and shows any failure in a message box.
Imports System.Data.Odbc
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports WINCER_TAB.CustomTabControl
Imports LanlarelFramework
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub InvestmentAccCash4Ledegrs()
        Try
            ' Cleared first so each call replaces earlier results instead of appending.
            Ary_InvestmentHavingCash4Ledgers.Clear()
            Dim cn As New OdbcConnection
            Dim dt As New System.Data.DataTable
            Dim sSQL2 As String
            Try
                ' A 32-bit process (pointer size 4) uses the 32-bit DSN, and a 64-bit process
                ' (size 8) uses the 64-bit one.
                If IntPtr.Size = 4 Then
                    cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            sSQL2 = ""
            sSQL2 = "Select $Name From Ledger Where $_PrimaryGroup Contains 'Investment'"
            ' If neither branch set a connection string, Open throws and the outer Catch reports
            ' it.
            cn.Open()
            Try
                Dim da = New Odbc.OdbcDataAdapter(sSQL2, cn)
                da.Fill(dt)
            Finally
                ' Closing in Finally releases the connection even when Fill fails.
                cn.Close()
            End Try
            For Each i As DataRow In dt.Rows
                ' Column 0 holds $Name, the only selected field.
                Ary_InvestmentHavingCash4Ledgers.Add(i(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
