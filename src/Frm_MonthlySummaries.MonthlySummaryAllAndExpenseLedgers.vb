' Fills the form's checked list box with ledger names read over ODBC, then builds one monthly
' summary worksheet from the ledgers the user ticked. There are two pairs of methods: one pair
' covers all ledgers and the other covers ledgers under the expenses group. The list methods must
' run first, because the summary methods only read Chlb_EM_Ledgers.CheckedItems. Each summary
' passes every ticked name through the shared Selected_Item field to Extract_Monthly_Reports,
' merges the results with CombineAllSheetIntoOne, and then formats and names the active sheet.
Imports System.Data.Odbc

Partial Public Class Frm_MonthlySummaries
    Inherits System.Windows.Forms.Form

    Public Sub MonthlySummaryAllLedgersList()
        'oStart Progress Bar
        STartProgressBar()

        ' Screen updates and alerts are switched off before the query runs and the list is
        ' refilled.
        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        ' Clearing first keeps repeated calls from adding the same names twice.
        Chlb_EM_Ledgers.Items.Clear()

        'oCommand for getting all records of using ODBC dll

        Try
            Dim ADOConn As OdbcConnection
            Dim DTab As DataTable
            Dim strSQL As String
            Dim ODBCDadp As OdbcDataAdapter
            ADOConn = New OdbcConnection
            DTab = New DataTable
            Try
                If 4 = IntPtr.Size Then
                    'for 32 bit system
                    ADOConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf 8 = IntPtr.Size Then
                    'for 64 bit system
                    ADOConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            ' The query returns one column, so Item(0) in the loop below is the ledger name.
            strSQL = "Select $Name as [Name] From ListofAllLedgers"

            ADOConn.Open()
            Try
                ODBCDadp = New OdbcDataAdapter(strSQL, ADOConn)
                ODBCDadp.Fill(DTab)
            Finally
                ' The Finally block closes and disposes the connection whether Fill succeeds or
                ' throws. The filled DataTable is still readable afterwards.
                ADOConn.Close()
                ADOConn.Dispose()
            End Try

            For Each odr As DataRow In DTab.Rows
                ' OrElse stops DBNull from reaching the Nothing comparison. In VB, a blank string
                ' also equals Nothing, so empty names are skipped too.
                If IsDBNull(odr.Item(0)) OrElse odr.Item(0) = Nothing Then
                    Continue For
                Else
                    ' Any name that contains this text is never offered as a choice.
                    If odr.Item(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    Else
                        Chlb_EM_Ledgers.Items.Add(odr.Item(0))
                    End If
                End If
            Next
        Catch ex As Exception

        End Try


        'oClose Progress Bar
        EndProgressBar()

    End Sub

    ''' <summary>
    ''' Ary_SelectedWorkSheetNames is cleared first, so entries from an earlier run are not left in
    ''' it when CombineAllSheetIntoOne runs.
    ''' </summary>
    Private Sub MonthlySummary_AllLedgers()
        Ary_SelectedWorkSheetNames.Clear()


        For i As Integer = 0 To Chlb_EM_Ledgers.CheckedItems.Count - 1
            ' Selected_Item is the shared field set before each extraction call. Ticked items are
            ' processed in list order.
            Selected_Item = Chlb_EM_Ledgers.CheckedItems.Item(i).ToString
            WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
            Extract_Monthly_Reports()
            EndProgressBar()
        Next

        CombineAllSheetIntoOne()

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try

        ' A1 is selected again outside the try block, so AutoFilter applies to the region around
        ' A1 even if the autofit step failed.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Globals.ThisAddIn.Application.Selection.AutoFilter
        ' The merged active sheet gets a fixed name, and that name is then recorded in
        ' ShtArrangement.
        Globals.ThisAddIn.Application.ActiveSheet.Name = "MonthlySummary_All"

        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

    End Sub


    Public Sub MonthlySummaryExpenseLedgersList()
        'oStart Progress Bar
        STartProgressBar()

        With Globals.ThisAddIn.Application
            .ScreenUpdating = False
            .DisplayAlerts = False
        End With
        Chlb_EM_Ledgers.Items.Clear()

        'oCommand for getting all records of using ODBC dll
        Try
            Dim ADOConn As OdbcConnection
            Dim DTab As DataTable
            Dim strSQL As String
            Dim ODBCDadp As OdbcDataAdapter
            ADOConn = New OdbcConnection
            DTab = New DataTable
            Try
                If 4 = IntPtr.Size Then
                    'for 32 bit system
                    ADOConn = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf 8 = IntPtr.Size Then
                    'for 64 bit system
                    ADOConn = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception

            End Try
            ' This query is the only difference from the all-ledgers list: the names come from the
            ' ledgers under the expenses group.
            strSQL = "Select $Name as [Name] From LedgerUnderExpensesGroup"

            ADOConn.Open()
            Try
                ODBCDadp = New OdbcDataAdapter(strSQL, ADOConn)
                ODBCDadp.Fill(DTab)
            Finally
                ADOConn.Close()
                ADOConn.Dispose()
            End Try

            For Each odr As DataRow In DTab.Rows
                If IsDBNull(odr.Item(0)) OrElse odr.Item(0) = Nothing Then
                    Continue For
                Else
                    If odr.Item(0).ToString.Contains("Profit & Loss A/c") Then
                        Continue For
                    Else
                        Chlb_EM_Ledgers.Items.Add(odr.Item(0))
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        'oClose Progress Bar
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' This has the same flow as MonthlySummary_AllLedgers, but the finished sheet gets a different
    ''' fixed name.
    ''' </summary>
    Private Sub MonthlySummary_ExpenseLedgers()
        Ary_SelectedWorkSheetNames.Clear()


        For i As Integer = 0 To Chlb_EM_Ledgers.CheckedItems.Count - 1
            Selected_Item = Chlb_EM_Ledgers.CheckedItems.Item(i).ToString
            WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
            Extract_Monthly_Reports()
            EndProgressBar()
        Next

        CombineAllSheetIntoOne()

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select
        Globals.ThisAddIn.Application.Selection.AutoFilter
        Globals.ThisAddIn.Application.ActiveSheet.Name = "MonthlySummary_Expenses"

        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

    End Sub
End Class
