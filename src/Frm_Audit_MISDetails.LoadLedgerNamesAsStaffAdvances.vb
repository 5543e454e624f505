' Fills the Chk_SelectLedger checklist with names of Tally ledgers whose names contain both
' "staff" and "advance" and whose closing balance is above zero. The list is cleared first, so a
' failure leaves it empty or partly filled and shows a message box.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

#Region "Advance To Staff"

    Private Sub LoadLedgerNamesAsStaffAdvances()

        Chk_SelectLedger.Items.Clear()
        STartProgressBar()
        Try
            Dim ODBCCNN As New Odbc.OdbcConnection
            Dim TLYDT As New DataTable
            Try
                ' IntPtr.Size gives the process bitness: 4 bytes picks the 32-bit DSN, 8 bytes the
                ' 64-bit one.
                If IntPtr.Size = 4 Then
                    ODBCCNN = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    ODBCCNN = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sSQL_Query As String = ""
            sSQL_Query = "Select $Name As [Name] From ListofAllLedgers Where ($Name Contains 'staff' And $Name Contains 'advance') And $_ClosingBalance > 0"

            ODBCCNN.Open()
            Try
                Dim AdapRR As OdbcDataAdapter = New Odbc.OdbcDataAdapter(sSQL_Query, ODBCCNN)
                AdapRR.Fill(TLYDT)
            Finally
                ' Closing in Finally releases the connection even if Fill throws.
                ODBCCNN.Close()
            End Try

            For Each DRTLY As DataRow In TLYDT.Rows
                ' Skips a name already added, so each ledger appears once.
                If Chk_SelectLedger.Items.Contains(DRTLY(0)) Then
                    Continue For
                End If
                If IsDBNull(DRTLY(0)) OrElse DRTLY(0) = Nothing Then
                    Continue For
                Else
                    Chk_SelectLedger.Items.Add(DRTLY(0))
                End If
            Next

        Catch ex As Exception
            MessageBox.Show("Could not load ledgers: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try


        ' Runs after the Catch, so the progress bar ends on success or failure.
        EndProgressBar()

    End Sub

#End Region

End Class
