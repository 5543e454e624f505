' Fills two form-level collections with ledger names read from Tally over ODBC, one for ledgers
' under the Direct or Indirect Expenses primary groups and one for Direct or Indirect Incomes.
' Each method clears its collection, opens a DSN chosen by process bitness, fills a DataTable from
' one query and copies each row's first column into the collection.
Imports System.Data.Odbc
Imports System.Net.Mail
Imports Microsoft.Office.Interop
Imports InteropExcel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports Tools = Microsoft.Office.Tools
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Mixpanel
Imports System.Timers
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports System.Windows
Imports Microsoft.VisualBasic.ApplicationServices
Imports PRISAREX_GRD.TreeGridView
Partial Public Class Frm_Audit_Compliances
    Inherits System.Windows.Forms.Form

    Private Sub ExpenseVouchersWithGST()
        Try
            ' Cleared before querying, so a failure later leaves the collection empty or partly
            ' filled rather than holding names from an earlier call.
            Ary_LedgersUnderExpenseVouchers.Clear()
            Dim DBConnection As New OdbcConnection ' database connection 
            Dim TablE_VoucherDetailLedgerWise As New DataTable
            Dim QuerY_GetVoucherDetails As String
            Dim ADapteR_VoucherDetail As OdbcDataAdapter
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each branch
                ' picks the Tally DSN for that bitness, both on port 9000.
                If (IntPtr.Size = 4) Then
                    DBConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then

                    DBConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                End If
            Catch ex As Exception

            End Try


            ' In Tally ODBC, $-prefixed names are ledger fields. Only ledgers whose primary group
            ' is one of the two expense groups come back, one row per ledger.
            QuerY_GetVoucherDetails = "Select $Name as [Name] From ListofAllLedgers Where $_PrimaryGroup = 'Direct Expenses' Or  $_PrimaryGroup = 'Indirect Expenses'"
            DBConnection.Open()
            ADapteR_VoucherDetail = New OdbcDataAdapter(QuerY_GetVoucherDetails, DBConnection)
            ADapteR_VoucherDetail.Fill(TablE_VoucherDetailLedgerWise)
            DBConnection.Close()

            ' Column 0 is the aliased Name, added in the order the driver returns rows.
            For Each RoW As DataRow In TablE_VoucherDetailLedgerWise.Rows
                Ary_LedgersUnderExpenseVouchers.Add(RoW(0))
            Next

        Catch ex As Exception

        End Try
    End Sub


    Private Sub IncomeVouchersWithGST()
        Try
            ' Same reset as the expense method, so the collection holds only this call's income
            ' ledgers.
            Ary_LedgersUnderIncomeVouchers.Clear()
            Dim DBConnection As New OdbcConnection ' database connection 
            Dim TablE_VoucherDetailLedgerWise As New DataTable
            Dim QuerY_GetVoucherDetails As String
            Dim ADapteR_VoucherDetail As OdbcDataAdapter
            Try
                If (IntPtr.Size = 4) Then
                    DBConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then

                    DBConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")

                End If
            Catch ex As Exception

            End Try


            ' Matches only ledgers under Direct Incomes or Indirect Incomes. Name is selected
            ' first so it lands in column 0.
            QuerY_GetVoucherDetails = "Select $Name as [Name], $Parent as [Parent], $_PrimaryGroup as [Primary Group], $_ClosingBalance as [Closing Balance] From ListofAllLedgers Where $_PrimaryGroup = 'Direct Incomes' Or  $_PrimaryGroup = 'Indirect Incomes'"
            DBConnection.Open()
            ADapteR_VoucherDetail = New OdbcDataAdapter(QuerY_GetVoucherDetails, DBConnection)
            ADapteR_VoucherDetail.Fill(TablE_VoucherDetailLedgerWise)
            DBConnection.Close()

            For Each RoW As DataRow In TablE_VoucherDetailLedgerWise.Rows
                ' RoW(0) is the Name column because of its position in the query.
                Ary_LedgersUnderIncomeVouchers.Add(RoW(0))
            Next

        Catch ex As Exception

        End Try
    End Sub



End Class
