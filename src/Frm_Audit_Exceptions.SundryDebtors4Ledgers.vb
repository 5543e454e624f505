' Refills Ary_SundryDebtorsLedgers with the names of ledgers whose primary group is Sundry
' Debtors, read through an ODBC data source on local port 9000.
Option Strict Off
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Data.OleDb
Imports System.Data.Odbc
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    Private Sub SundryDebtors4Ledgers()
        Try
            Dim OdbcCon As OdbcConnection
            Dim DaSG As OdbcDataAdapter
            Dim DtSG As DataTable
            Dim Qry As String

            ' Cleared first, so if the read fails the outer Catch leaves the list empty.
            Ary_SundryDebtorsLedgers.Clear()

            'odbc connection
            OdbcCon = New OdbcConnection()
            DtSG = New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each selects its
                ' own DSN.
                If (IntPtr.Size = 4) Then
                    OdbcCon = New OdbcConnection("DSN=TallyODBC_9000;" + "PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    OdbcCon = New OdbcConnection("DSN=TallyODBC64_9000;" + "PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Qry = ""
            Qry = "Select $Name From Ledger Where $_PrimaryGroup = 'Sundry Debtors'"
            Try
                OdbcCon.Open()
                DaSG = New OdbcDataAdapter(Qry, OdbcCon)
                DaSG.Fill(DtSG)
            Finally
                ' Closing in Finally releases the connection even when Open or Fill throws.
                OdbcCon.Close()
            End Try
            For Each Dr As DataRow In DtSG.Rows
                ' Dr(0) is the $Name column from the query.
                Ary_SundryDebtorsLedgers.Add(Dr(0))
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
