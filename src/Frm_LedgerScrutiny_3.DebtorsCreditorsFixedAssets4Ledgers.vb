Imports System.Data.Odbc
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_GRD

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Refills the debtor list from the local Tally ODBC source. Every error is shown, and a
    ''' failed read leaves the list empty.
    ''' </summary>
    Private Sub SundryDebtors4Ledgers()
        Try
            ' The list is cleared before connecting, so a failed query never leaves names from an
            ' earlier read.
            Ary_SundryDebtorsLedgers.Clear()

            Dim TallyConnection As OdbcConnection = New OdbcConnection
            Dim dtTallrecords As New DataTable()

            'Creating Odbc connection for both 32bit and 64bit Tally
            Try
                'if 32bit than this block will execute
                If IntPtr.Size = 4 Then
                    ' IntPtr.Size is 4 in a 32-bit process. An ODBC DSN must match the bitness of
                    ' the process, so each build uses its own DSN.
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    'if 64bit than this block will execute
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim strQuery As String = ""

            strQuery = ""
            strQuery = "Select $Name From Ledger Where $_PrimaryGroup = 'Sundry Debtors'"

            ' If neither size matched, the connection has no connection string and Open throws,
            ' which the outer Catch shows.
            TallyConnection.Open()

            Try
                Dim da As OdbcDataAdapter
                da = New OdbcDataAdapter(strQuery, TallyConnection)
                da.Fill(dtTallrecords)
            Finally
                TallyConnection.Close()
            End Try

            For Each row As DataRow In dtTallrecords.Rows
                ' $Name is the only selected column, so row(0) is the ledger name.
                Ary_SundryDebtorsLedgers.Add(row(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as SundryDebtors4Ledgers, for the Sundry Creditors primary group.
    ''' </summary>
    Private Sub SundryCreditors4Ledgers()
        Try
            Ary_SundryCreditorsLedgers.Clear()

            Dim TallyConnection As OdbcConnection = New OdbcConnection
            Dim dtTallrecords As New DataTable()

            'Creating Odbc connection for both 32bit and 64bit Tally
            Try
                'if 32bit than this block will execute
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    'if 64bit than this block will execute
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim strQuery As String = ""

            strQuery = ""
            strQuery = "Select $Name From Ledger Where $_PrimaryGroup = 'Sundry Creditors'"

            TallyConnection.Open()

            Try
                Dim da As OdbcDataAdapter
                da = New OdbcDataAdapter(strQuery, TallyConnection)
                da.Fill(dtTallrecords)
            Finally
                TallyConnection.Close()
            End Try

            For Each row As DataRow In dtTallrecords.Rows
                Ary_SundryCreditorsLedgers.Add(row(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as SundryDebtors4Ledgers, for the Fixed Assets primary group.
    ''' </summary>
    Private Sub FixedAssets4Ledgers()
        Try
            Ary_FixedAssetsLedgers.Clear()

            Dim TallyConnection As OdbcConnection = New OdbcConnection
            Dim dtTallrecords As New DataTable()

            'Creating Odbc connection for both 32bit and 64bit Tally
            Try
                'if 32bit than this block will execute
                If IntPtr.Size = 4 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                    'if 64bit than this block will execute
                ElseIf IntPtr.Size = 8 Then
                    TallyConnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim strQuery As String = ""

            strQuery = ""
            strQuery = "Select $Name From Ledger Where $_PrimaryGroup = 'Fixed Assets'"

            TallyConnection.Open()

            Try
                Dim da As OdbcDataAdapter
                da = New OdbcDataAdapter(strQuery, TallyConnection)
                da.Fill(dtTallrecords)
            Finally
                TallyConnection.Close()
            End Try

            For Each row As DataRow In dtTallrecords.Rows
                Ary_FixedAssetsLedgers.Add(row(0))
            Next

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
