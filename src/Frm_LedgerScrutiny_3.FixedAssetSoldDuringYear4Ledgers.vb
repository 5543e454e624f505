' Refills the form's list Ary_FixedAssetsSoldDuringYearLedgers with the names of every Tally
' ledger whose primary group is 'Fixed Assets', read over a local Tally ODBC connection on port
' 9000. The list is cleared first, so each call replaces earlier contents, and any error is shown
' in a message box.
Imports System
Imports System.Data
Imports System.Data.Odbc
Imports WINFORMS = System.Windows.Forms
Imports WORD = Microsoft.Office.Interop.Word
Imports EXCEL = Microsoft.Office.Interop.Excel
Imports WINCER = WINCER_GRD.GRD
Imports WINCER_PF.CER_PF
Imports WINCER_Tab.CustomTabControl
Imports System.Drawing
Imports System.Drawing.Printing
Imports WINCER_GRD
Imports Microsoft.Win32
Imports System.Collections
Imports System.Windows
Imports System.Management

Partial Public Class Frm_LedgerScrutiny_3 'Dt 04-03-09
    Inherits System.Windows.Forms.Form

    Private Sub FixedAssetSoldDuringYear4Ledgers()
        Try
            Ary_FixedAssetsSoldDuringYearLedgers.Clear()
            'Get Ledger master data from Tally Database
            Dim Tally_CompConnection As New OdbcConnection
            Dim Tally_Comp_Data As New DataTable
            Try
                ' The DSN is chosen by pointer size: 4 bytes picks the 32-bit DSN and 8 bytes the
                ' 64-bit one.
                If IntPtr.Size = 4 Then '32bit pc
                    Tally_CompConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then '64bit pc
                    Tally_CompConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If

            Catch ex As Exception
            End Try
            Dim sSQL As String = ""
            sSQL = ""
            sSQL = "Select $Name From Ledger Where $_PrimaryGroup = 'Fixed Assets'"

            Tally_CompConnection.Open()

            Try
                Dim Tally_Comp_Adp As New OdbcDataAdapter(sSQL, Tally_CompConnection)
                Tally_Comp_Adp.Fill(Tally_Comp_Data)
            Finally
                ' Closing and disposing in Finally releases the connection even when Fill throws,
                ' and that error still reaches the outer Catch.
                Tally_CompConnection.Close()
                Tally_CompConnection.Dispose()
            End Try

            For Each Tally_Comp_Row As DataRow In Tally_Comp_Data.Rows

                ' The query returns only $Name, so column 0 of each row holds one ledger name.
                Ary_FixedAssetsSoldDuringYearLedgers.Add(Tally_Comp_Row(0))

            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub


End Class
