' Lists the names of ledgers whose primary group is Direct Incomes or Indirect Incomes, read from
' Tally over ODBC, in the ledger checklist. The progress bar runs around the query, and any error
' is shown in a message box.
Imports System.Collections.Specialized.BitVector32
Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Drawing
Imports System.Drawing.Imaging
Imports T_CAAT.FormInputBox
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.Drawing.Printing
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerNamesAsPerIncomes()
        Chk_SelectLedger.Items.Clear()
        STartProgressBar()


        Try
            Dim mycon As New Odbc.OdbcConnection
            Dim dt As DataTable = New DataTable()
            Try
                ' A pointer size of 4 means a 32-bit process and 8 a 64-bit one, and each needs
                ' its own DSN.
                If IntPtr.Size = 4 Then
                    mycon = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    mycon = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Dim query As String = ""

            ' Doubled quotes put literal quotes around each group name.
            query = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""Direct Incomes"" Or $_PrimaryGroup = ""Indirect Incomes"""

            mycon.Open()
            Dim adapter As OdbcDataAdapter = New OdbcDataAdapter(query, mycon)
            Try
                adapter.Fill(dt)
            Finally
                mycon.Close()
                adapter.Dispose()
                mycon.Dispose()
            End Try
            For Each row As DataRow In dt.Rows
                ' Names already listed are skipped, so duplicates appear once.
                If Chk_SelectLedger.Items.Contains(row(0)) Then
                Else
                    ' Null and empty names are skipped.
                    If IsDBNull(row(0)) OrElse row(0) = Nothing Then
                    Else
                        Chk_SelectLedger.Items.Add(row(0))
                    End If

                End If
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' Reached even after a connection or query failure, because the outer Catch handles it.
        EndProgressBar()
    End Sub

End Class
