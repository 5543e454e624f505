' FILLS THE LEDGER CHECKLIST WITH THE NAMES OF LEDGERS WHOSE PRIMARY GROUP IS SALES ACCOUNTS, READ
' FROM TALLY OVER ODBC. THE LIST IS CLEARED AND THE PROGRESS BAR STARTED FIRST, AND ANY ERROR IS
' SHOWN IN A MESSAGE BOX BEFORE THE BAR STOPS.
Imports System.Data.Odbc
Partial Public Class Frm_Audit_MISDetails
    Inherits System.Windows.Forms.Form

    'LOADS LEDGERS OF THE SALES ACCOUNTS GROUP INTO THE CHECKLISTBOX
    Private Sub LoadLedgerNamesAsPerSalesAccount()
        Chk_SelectLedger.Items.Clear()
        Call STartProgressBar()

        Try
            Dim Con1Tally As New OdbcConnection
            Dim Dt0 As New DataTable

            Try
                ' INTPTR.SIZE IS 4 IN A 32-BIT PROCESS AND 8 IN A 64-BIT ONE, SO THE DSN MATCHING
                ' THE PROCESS IS CHOSEN.
                If IntPtr.Size = 4 Then
                    Con1Tally = New Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Con1Tally = New Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try


            Dim SSQL As String = ""
            SSQL = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""Sales Accounts"""
            Con1Tally.Open()
            Try
                Dim DA As New OdbcDataAdapter(SSQL, Con1Tally)
                DA.Fill(Dt0)
            Finally
                ' FINALLY CLOSES THE CONNECTION EVEN IF FILL THROWS; THE ERROR STILL REACHES THE
                ' OUTER CATCH.
                Con1Tally.Close()
            End Try

            For Each drow As DataRow In Dt0.Rows

                ' A NAME ALREADY IN THE LIST IS SKIPPED, SO EACH NAME APPEARS ONCE.
                If Chk_SelectLedger.Items.Contains(drow(0)) Then
                    Continue For
                End If
                ' ORELSE SKIPS THE SECOND TEST WHEN THE CELL IS DBNULL.
                If IsDBNull(drow(0)) OrElse drow(0) = Nothing Then
                    Continue For
                End If
                Chk_SelectLedger.Items.Add(drow(0))


            Next
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' ERRORS ABOVE ARE CAUGHT AND SHOWN, SO THIS ALWAYS RUNS AND THE PROGRESS BAR STOPS.
        Call EndProgressBar()
    End Sub

End Class
