' Fetches the selected stock item's opening quantity, rate and value from Tally through ODBC and
' stores them in OB_Qty, OB_Rate and OB_Value. The data source name is picked by process bitness.
' Any exception clears all three fields to empty strings.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Threading.Timer
Imports System.Management

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Data.Odbc
Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub Inv_GettingOpbalance()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            Dim conn As Odbc.OdbcConnection = New Odbc.OdbcConnection
            Dim datasetq7 As New System.Data.DataTable
            Dim sqlq7 As String
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matches
                ' the driver bitness.
                If IntPtr.Size = 4 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If

            Catch ex As Exception

            End Try

            sqlq7 = "Select $Name,$OpeningBalance,$OpeningRate,$OpeningValue From StockItem Where $Name = " & Selected_Item & ""
            ' Open sits outside the inner Try, so a connection failure goes to the outer catch,
            ' which blanks the three fields.
            conn.Open()
            Try
                Dim stockcmd As New System.Data.Odbc.OdbcDataAdapter(sqlq7, conn)
                stockcmd.Fill(datasetq7)
            Finally
                conn.Close()
                conn.Dispose()
            End Try

            ' With several rows the last one wins. With no rows, the three fields keep their
            ' earlier values.
            For Each rows As DataRow In datasetq7.Rows
                ' Item 0 is $Name, so items 1 to 3 follow the select list's order.
                OB_Qty = rows.Item(1)
                OB_Rate = rows.Item(2)
                OB_Value = rows.Item(3)

            Next

        Catch ex As Exception
            OB_Qty = ""
            OB_Rate = ""
            OB_Value = ""
        End Try


    End Sub
End Class
