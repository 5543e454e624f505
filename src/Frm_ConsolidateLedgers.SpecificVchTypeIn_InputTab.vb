' Fills the Chk_Ext_VchType list with voucher type names read over ODBC from a local data source
' on port 9000. Empty names and any name containing "Profit & Loss A/c" are left out.
Imports System.Data
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Security.Cryptography
Imports System.Management
Imports System.IO.Directory
Imports System.IO.Path
Imports System.IO.File


Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    Private Sub SpecificVchTypeIn_InputTab()
        ' The list is cleared first so that calling this again does not add the same names twice.
        Chk_Ext_VchType.Items.Clear()
        Try
            Dim odbcCon As New Odbc.OdbcConnection()
            Dim dtTypeName As New DataTable
            Try
                ' The DSN is chosen by pointer size: 4 bytes means a 32-bit process and 8 means a
                ' 64-bit one.
                If IntPtr.Size = 4 Then
                    odbcCon = New Odbc.OdbcConnection(connectionString:="DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    odbcCon = New Odbc.OdbcConnection(connectionString:="DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            ' Only voucher types that have more than one voucher are returned.
            Dim Query As String = "Select $Name As [Name] From VoucherType Where $_TotalVouchers > 1"
            Dim TypeReport As System.Data.Odbc.OdbcDataAdapter

            Try
                odbcCon.Open()
                TypeReport = New Odbc.OdbcDataAdapter(Query, odbcCon)
                TypeReport.Fill(dtTypeName)
            Finally
                odbcCon.Close()
                odbcCon.Dispose()
            End Try
            'Adding data of Voucher Type table
            For Each dr As DataRow In dtTypeName.Rows
                If dr(0) = Nothing Then
                    Continue For
                Else
                    If dr(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    Else
                        Chk_Ext_VchType.Items.Add(dr(0))
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
End Class
