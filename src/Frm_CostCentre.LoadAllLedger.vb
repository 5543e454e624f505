Imports Microsoft.VisualBasic.CompilerServices
Imports System.Windows.Forms
Imports System.Data.Odbc
Imports System.Drawing.Text
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Public Sub LoadAllLedger()

        STartProgressBar()
        ''*****THIS SUBROUTINE LOADS ALL LEDGERS INTO THE CHECKED LIST BOX
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' Cleared before the query, so if it fails the list is left empty rather than holding
        ' stale ledgers.
        Chk_Trans_Ledgers.Items.Clear()

        ''*****CAPTURE EXCEPTIONS IN 'TRY' BLOCK
        Try
            '' *********DECLARING VARIABLE AND CREATE OBJECTS**********
            Dim Cn As New OdbcConnection
            Dim Dt As New DataTable
            Dim Da As OdbcDataAdapter
            Dim Sql_Str As String
            ''*****GET ALL LEDGERS WITH NON ZERO BALANCES
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so this picks the
                ' DSN whose driver matches the host Excel's bitness.
                If (IntPtr.Size = 4) Then
                    Cn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf (IntPtr.Size = 8) Then
                    Cn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            Sql_Str = "Select $Name as [Name] from ListofAllLedgers Where $OpeningBalance <> 0 Or $_ThisYearBalance <> 0 Or $_CashInFlow <> 0 Or $_CashOutFlow <> 0"
            Cn.Open()
            Try
                Da = New OdbcDataAdapter(Sql_Str, Cn)
                Da.Fill(Dt)
            Finally
                Cn.Close()
            End Try

            '' *****FILL UP THE LIST BOX WITH LEDGER NAMES

            For Each drw As DataRow In Dt.Rows
                ' Under late binding an empty string compares equal to Nothing, so blank names are
                ' skipped too.
                If drw(0) = Nothing Then
                    Continue For
                Else
                    Chk_Trans_Ledgers.Items.Add(drw(0))
                End If

            Next


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        ' Reached on success or failure, because every exception above is caught.
        EndProgressBar()
    End Sub

End Class
