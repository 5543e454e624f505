' Reads stock item names from a local Tally instance over ODBC and appends them to listOfAccounts,
' keeping only items whose inward quantity is above zero.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports System.Data.SqlClient
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Win32
Imports System.Management
Imports System.IO.Compression
Imports System.Drawing.Imaging
Imports WINCER_PF
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Partial Public Class Frm_PurchaseRegisters
    Inherits System.Windows.Forms.Form

    Private Sub Check_StockItemAvailable()
        Dim odbcConn As OdbcConnection = Nothing
        ' The DSN is chosen by process bitness, since 32-bit and 64-bit processes need different
        ' ODBC drivers; both use port 9000.
        If IntPtr.Size = 4 Then
            odbcConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        ElseIf IntPtr.Size = 8 Then
            odbcConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
        End If

        Dim sqlcmd As String = "Select $Name,$_InwardQuantity From StockItem Where $_InwardQuantity > 0"
        Dim odbcCmd As New OdbcCommand(sqlcmd)
        odbcConn.Open()
        Try
        odbcCmd.Connection = odbcConn
        Dim odbcReader As OdbcDataReader = odbcCmd.ExecuteReader()
        While odbcReader.Read
            ' Only the name column is kept, and the list is never cleared, so repeated calls
            ' append the same names again.
            listOfAccounts.Add(odbcReader.Item(0).ToString)

        End While
        Finally
            ' Runs whether or not reading throws.
            odbcConn.Close()
        End Try
    End Sub
End Class
