' Reads the names of every ledger whose primary group is Direct Incomes or Indirect Incomes from a
' local Tally server over ODBC and stores them in the shared list Ary_IncomeReceivedCash4Ledgers.
' The ODBC data source is chosen by process bitness, and any failure is shown to the user rather
' than thrown.
Imports System
Imports System.Data
Imports System.IO.StringWriter
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Runtime.InteropServices.OLE
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.Win32
Imports System.Net.NetworkInformation

Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub IncomeReceivedCash4Ledgers()
        Dim Tally_Con As OdbcConnection
        Dim dtbl_Tally_Tables As System.Data.DataTable
        Dim StrSql As String
        Dim Tally_Dt_Adpt As OdbcDataAdapter
        Try
            ' Cleared first, so any failure below, which is reported, leaves an empty list.
            Ary_IncomeReceivedCash4Ledgers.Clear()
            Tally_Con = New OdbcConnection
            dtbl_Tally_Tables = New System.Data.DataTable
            Try
                ' A pointer size of 4 means a 32-bit process and 8 means 64-bit, and each needs
                ' its own DSN; otherwise the blank connection from above stays, so Open fails into
                ' the outer Catch.
                If IntPtr.Size = 4 Then
                    Tally_Con = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Tally_Con = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch Exp As Exception
            End Try
            StrSql = ""
            ' Only the name column is selected, which is why each row is read at index 0.
            StrSql = "Select $Name From Ledger Where $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Direct Incomes'"
            Tally_Con.Open()
            Tally_Dt_Adpt = New OdbcDataAdapter(StrSql, Tally_Con)
            Tally_Dt_Adpt.Fill(dtbl_Tally_Tables)
            Tally_Con.Close()
            For Each Row_CI As DataRow In dtbl_Tally_Tables.Rows
                'Ledger Name
                Ary_IncomeReceivedCash4Ledgers.Add(Row_CI(0))
            Next
        Catch ex As Exception
            MessageBox.Show("Income ledgers could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs even after a failure; closing an already closed connection does nothing.
            If Tally_Con IsNot Nothing Then Tally_Con.Close()
        End Try
    End Sub
End Class
