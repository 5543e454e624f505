' Holds two parts of the audit-summary form. One is the option handlers: checking a sub-option
' also selects its parent report, and a select-all box sets all six monthly chart boxes at once.
' The other, BankRelatedLedgers, reads ledgers in the bank account groups from an ODBC data source
' and appends their names to the shared Ary_Extract_SelectedLedgerName list, which the form's
' other report code reads.
Imports System.Data.Odbc
Imports System.Environment

Imports System.Math
Imports System.Drawing
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class Frm_AuditSummaries
    ''' <summary>
    ''' Each sub-option handler acts only when its button becomes checked. It then checks the parent
    ''' report button, so picking a sub-option never leaves a different report selected. Unchecking
    ''' a sub-option leaves the parent as it is.
    ''' </summary>
    Private Sub Rb_NegativeBalances4All_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_NegativeBalances4All.Checked = True Then
            Rb_MonthlySummaryAllLedgers.Checked = True
        End If
    End Sub

    Private Sub Rb_NegativeBalances4Revenue_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_NegativeBalances4Revenue.Checked = True Then
            Rb_RevenueLedger_Monthly.Checked = True
        End If
    End Sub


    Private Sub Rb_NegativeBalances4Expenses_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_NegativeBalances4Expenses.Checked = True Then
            Rb_MonthlySummaryExpLedgers.Checked = True
        End If
    End Sub

    Private Sub Rb_MonthlyColNettTrans_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_MonthlyColNettTrans.Checked = True Then
            Rb_MonthlySummaryAllLedgers.Checked = True
        End If
    End Sub

    Private Sub Rb_MonthlyColPercAllLedgers_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_MonthlyColPercAllLedgers.Checked = True Then
            Rb_MonthlySummaryAllLedgers.Checked = True
        End If
    End Sub


    Private Sub Rb_MonthlyNettTransRevenue_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_MonthlyNettTransRevenue.Checked = True Then
            Rb_RevenueLedger_Monthly.Checked = True
        End If
    End Sub

    Private Sub Rb_MonthlyColRevLedgers_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_MonthlyColRevLedgers.Checked = True Then
            Rb_RevenueLedger_Monthly.Checked = True
        End If
    End Sub


    Private Sub Rb_MonthlyNettTransExpenses_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_MonthlyNettTransExpenses.Checked = True Then
            Rb_MonthlySummaryExpLedgers.Checked = True
        End If
    End Sub

    Private Sub Rb_MonthlyColExpLedgers_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_MonthlyColExpLedgers.Checked = True Then
            Rb_MonthlySummaryExpLedgers.Checked = True
        End If
    End Sub


    ''' <summary>
    ''' Both inventory column options lead back to the inventory transactions report, just as the
    ''' ledger options above lead back to their monthly summary.
    ''' </summary>
    Private Sub Rb_InvTranCol_CBQty_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_InvTranCol_CBQty.Checked = True Then
            Rb_InventoryTransactions.Checked = True
        End If
    End Sub

    Private Sub Rb_InvTranCol_CBValue_CheckedChanged(sender As Object, e As EventArgs)
        If Rb_InvTranCol_CBValue.Checked = True Then
            Rb_InventoryTransactions.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the select-all state to each of the six monthly chart boxes. The ElseIf branch runs
    ''' whenever the box is unchecked, so clearing select-all also clears every chart choice.
    ''' </summary>
    Private Sub Chk_ChartSelectAll_CheckedChanged(sender As Object, e As EventArgs)
        If Chk_ChartSelectAll.Checked = True Then
            Chk_Monthly_ColumnCluster.Checked = True
            Chk_Monthly_Pie.Checked = True
            Chk_Monthly_Line.Checked = True
            Chk_Monthly_Statistics.Checked = True
            Chk_Monthly_Bar.Checked = True
            Chk_Monthly_Radar.Checked = True
        ElseIf Chk_ChartSelectAll.Checked = False Then
            Chk_Monthly_ColumnCluster.Checked = False
            Chk_Monthly_Pie.Checked = False
            Chk_Monthly_Line.Checked = False
            Chk_Monthly_Statistics.Checked = False
            Chk_Monthly_Bar.Checked = False
            Chk_Monthly_Radar.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Fills the shared ledger list with bank ledger names. Any error, whether in connecting,
    ''' opening or filling, is caught and dropped, so callers get whatever names were added before
    ''' the failure.
    ''' </summary>
    Private Sub BankRelatedLedgers()
        Dim Qry As String
        Try
            'connect to tally database
            Dim OdbcConn As New OdbcConnection
            Dim TB_OBRel As New DataTable

            Try
                ' Picks the DSN that matches the process bitness, since a 32-bit process needs the
                ' 32-bit DSN and a 64-bit one needs the 64-bit DSN. If the size is neither,
                ' OdbcConn keeps the connection created above with no connection string.
                If IntPtr.Size = 4 Then
                    '32-bit process
                    OdbcConn = New OdbcConnection("DSN=TallyODBC_9000" & ";PORT=" & 9000 & ";DRIVER=Tally ODBC Driver;SERVER={(local)}")

                ElseIf IntPtr.Size = 8 Then
                    '64-bit process
                    OdbcConn = New OdbcConnection("DSN=TallyODBC64_9000" & ";PORT=" & 9000 & ";DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If


            Catch ex As Exception
            End Try


            Qry = ""
            ' Column 0 of each result row is the ledger name, which the loop below reads by index.
            Qry = "Select $Name as [Name],$_PrimaryGroup as [Primary_Group] from ListofAllLedgers Where $_PrimaryGroup = 'Bank Accounts' Or $_PrimaryGroup = 'Bank OD A/c' And $_ThisYearBalance > 0"

            OdbcConn.Open()

            ' The Finally block closes the connection even when Fill throws, and the exception
            ' then reaches the outer Catch.
            Try
                Dim DA_OBRel As New OdbcDataAdapter(Qry, OdbcConn)
                DA_OBRel.Fill(TB_OBRel)
            Finally
                OdbcConn.Close()
            End Try
            ' Names are appended without clearing the list or checking for duplicates, so calling
            ' this twice adds each bank ledger twice.
            For Each dr As DataRow In TB_OBRel.Rows
                Ary_Extract_SelectedLedgerName.Add(dr(0))
            Next
        Catch ex As Exception
        End Try
    End Sub


End Class
