' Fills Ary_IncomeReceivedCash4Ledgers with the names of Tally ledgers whose primary group is
' Direct or Indirect Incomes. It reads them over ODBC from a local Tally instance on port 9000 and
' reports any failure in a message box.
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Data.Odbc
Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub IncomeReceivedCash4Ledgers()
        Try
            ' Clearing first means a failed query leaves the list empty rather than holding
            ' earlier names.
            Ary_IncomeReceivedCash4Ledgers.Clear()
            Dim ObjODBCcon_Tally As New OdbcConnection
            Dim DT_Tally As New DataTable
            Dim ODBC_Data_Adaptr1 As OdbcDataAdapter
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN matching
                ' the process bitness is chosen.
                If IntPtr.Size = 4 Then ObjODBCcon_Tally = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                If IntPtr.Size = 8 Then ObjODBCcon_Tally = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            Catch ex As Exception
            End Try
            Dim StrCollection As String = ""

            StrCollection = ""
            StrCollection = "Select $Name From Ledger Where $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Direct Incomes'"

            ObjODBCcon_Tally.Open()
            Try
                ODBC_Data_Adaptr1 = New OdbcDataAdapter(StrCollection, ObjODBCcon_Tally)
                ODBC_Data_Adaptr1.Fill(DT_Tally)
            Finally
                ' The connection closes even when Fill throws, and that exception then reaches the
                ' outer Catch.
                ObjODBCcon_Tally.Close()
            End Try
            For Each row As DataRow In DT_Tally.Rows()
                ' Column 0 is $Name, the only selected field.
                Ary_IncomeReceivedCash4Ledgers.Add(row(0))
            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
End Class
