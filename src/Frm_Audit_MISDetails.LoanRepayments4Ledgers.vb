' Reads every ledger name whose parent group is 'Loans (Liability)' from a local Tally ODBC source
' on port 9000 into the form's shared Ary_LoansRepaymentsLedgers list, replacing its earlier
' contents; errors are swallowed silently.
Imports T_CAAT.General_Utilities
Imports WINCER_PF.FRM1
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Imports T_CAAT.RangeUtilities
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports WINCER_GRD.GRD
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    Private Sub LoanRepayments4Ledgers()
        Try
            ' Clearing first means a failed query leaves the list empty, not stale.
            Ary_LoansRepaymentsLedgers.Clear()
            Dim AdpTemp As OdbcDataAdapter
            Dim tallyOdbc_Connection As New OdbcConnection
            Dim DtTemp As DataTable
            Dim TempString As String
            DtTemp = New DataTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN chosen
                ' must match that bitness.
                If IntPtr.Size = 4 Then
                    tallyOdbc_Connection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    tallyOdbc_Connection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            TempString = ""
            TempString = "Select $Name From Ledger Where $Parent = 'Loans (Liability)'"
            Try
                tallyOdbc_Connection.Open()
                AdpTemp = New OdbcDataAdapter(TempString, tallyOdbc_Connection)
                AdpTemp.Fill(DtTemp)
            Finally
                ' Closes even when Fill throws; the outer Catch then discards the exception.
                tallyOdbc_Connection.Close()
            End Try
            For Each dr As DataRow In DtTemp.Rows
                ' Column 0 is $Name, the only selected column.
                Ary_LoansRepaymentsLedgers.Add(dr(0))
            Next
        Catch ex As Exception
        End Try
    End Sub

End Class
