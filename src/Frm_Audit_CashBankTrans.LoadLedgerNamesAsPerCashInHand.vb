' Fills the Chk_SelectLedger list with the names of ledgers whose primary group is cash in hand,
' read through the Tally ODBC driver on port 9000. The progress bar starts before the query and
' ends after it, including when an error is reported in a message box.
Imports System.Data.Odbc
Partial Public Class Frm_Audit_CashBankTrans
    Inherits System.Windows.Forms.Form

    Private Sub LoadLedgerNamesAsPerCashInHand()
        Chk_SelectLedger.Items.Clear()
        GlobalVariable1.STartProgressBar()
        Try

            Dim TallyODBCConn As New OdbcConnection
            Dim DT_EmployeeMasterList As New DataTable
            Try
                ' The DSN is chosen by process bitness; on any other pointer size the connection
                ' has no connection string, so Open throws and the outer Catch reports it.
                If IntPtr.Size = 4 Then
                    TallyODBCConn = New OdbcConnection("DSN=TallyODBC_9000;" _
                                                                & "PORT=9000;DRIVER=Tally ODBC Driver;" _
                                                                & "SERVER={(local)}")

                ElseIf IntPtr.Size = 8 Then

                    TallyODBCConn = New OdbcConnection("DSN=TallyODBC64_9000;" _
                                                                & "PORT=9000;DRIVER=Tally ODBC Driver;" _
                                                                & "SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try

            Dim sqlquery As String = ""
            sqlquery = ""

            ' Both spellings of the cash group are matched.
            sqlquery = "Select $Name As [Name] From ListofAllLedgers Where $_PrimaryGroup = ""CashInHand"" " _
                    & " Or $_PrimaryGroup = ""Cash-In-Hand"""


            Try
                TallyODBCConn.Open()

                'Retrieve records from Master and populate the DataTable.
                Dim da As New OdbcDataAdapter(sqlquery, TallyODBCConn)
                da.Fill(DT_EmployeeMasterList)
            Finally
                ' Close runs in Finally, so the connection is released even when Fill throws; the
                ' exception still reaches the outer Catch.
                TallyODBCConn.Close()
            End Try


            For Each dr As DataRow In DT_EmployeeMasterList.Rows
                ' Names already listed are skipped, as are null and empty names, since an empty
                ' string equals Nothing here, so each ledger appears once.
                If Chk_SelectLedger.Items.Contains(dr(0)) Then
                Else
                    If IsDBNull(dr(0)) OrElse dr(0) = Nothing Then
                    Else
                        Chk_SelectLedger.Items.Add(dr(0))
                    End If

                End If
            Next



        Catch ex As Exception
            MessageBox.Show("Cash ledgers could not be read: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        GlobalVariable1.EndProgressBar()

    End Sub


End Class
