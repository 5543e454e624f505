' Builds monthly summary sheets for ledgers chosen in two checked-list boxes on the audit
' summaries form. The three List methods query an ODBC data source for ledger names and fill
' Chlb_EM_Ledgers or Chlb_EM_RevLedgers. The matching MonthlySummary_ methods walk the checked
' items, set the shared Selected_Item field and call Extract_Monthly_Reports for each one. They
' then merge the results with CombineAllSheetIntoOne and format, rename and record the active
' sheet. A List method must run before its summary method, and the all-ledger and expense variants
' share one list box, so whichever list was loaded last is the one extracted.
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports WINCER_Tab
Imports WINCER_GRD
Imports WINCER_PF

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Chlb_EM_Ledgers with every ledger name the ODBC source returns. Any exception while
    ''' connecting, querying or filling is caught and ignored, so on failure the list stays as
    ''' cleared below, and the progress bar is still ended.
    ''' </summary>
    Public Sub MonthlySummaryAllLedgersList()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        ' Cleared before the query so that a repeated call replaces the names rather than
        ' appending to them.
        Chlb_EM_Ledgers.Items.Clear()
        Try
            Dim conn As New System.Data.Odbc.OdbcConnection
            Dim dataT As New DataTable
            Try
                'Establish connection
                If IntPtr.Size = 4 Then
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN is
                    ' chosen to match because a process can only load ODBC drivers of its own
                    ' bitness.
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim strSQL As String
            ' The query returns a single column, so r(0) in the loop below is the ledger name.
            strSQL = "Select $Name as [Name] From ListofAllLedgers"
            conn.Open()
            Dim da As New Data.Odbc.OdbcDataAdapter(strSQL, conn)
            da.Fill(dataT)
            conn.Close()

            ' Rows whose value equals Nothing are skipped, as is any name that contains "Profit &
            ' Loss A/c" anywhere in it, so a ledger with that name is never offered for selection.
            For Each r As DataRow In dataT.Rows
                If r(0) = Nothing Then
                    Continue For
                Else
                    If r(0).ToString().Contains("Profit & Loss A/c") Then
                        Continue For
                    Else
                        ' The raw cell value is added; CheckedItems later returns it, and ToString
                        ' turns it back into the name.
                        Chlb_EM_Ledgers.Items.Add(r(0))
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Runs one extraction per checked ledger and then merges them. With three items checked,
    ''' Extract_Monthly_Reports runs three times and CombineAllSheetIntoOne runs once afterwards.
    ''' With nothing checked, the loop is skipped but combining still runs.
    ''' </summary>
    Private Sub MonthlySummary_AllLedgers()
        'The following part is to Select the item which is checked in AuditSummaries form.
        'And then Extract the details of the selected item separately.
        'Then the details are combined into same sheet.
        Ary_SelectedWorkSheetNames.Clear()
        For i = 0 To Chlb_EM_Ledgers.CheckedItems.Count - 1
            ' Selected_Item is assigned before Extract_Monthly_Reports is called, and that call
            ' takes no arguments, so this order must be kept.
            Selected_Item = Chlb_EM_Ledgers.CheckedItems(i).ToString()
            processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
            Extract_Monthly_Reports()
            ' The progress bar is ended after every ledger, not once at the end.
            EndProgressBar()
        Next
        CombineAllSheetIntoOne()
        'The following part is to AutoFit the columns of the combined Sheet.
        Try
            ' Selection and autofit sit inside the Try, so a failure here does not stop the filter
            ' and rename that follow.
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try

        ' A1 is selected again outside the Try so the filter starts from A1 whether or not autofit
        ' succeeded. AutoFilter on a single cell covers the data region around it.
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        ' Excel rejects a sheet name that is already used in the workbook, so a second run in the
        ' same workbook raises an error here, outside any Try.
        Globals.ThisAddIn.Application.ActiveSheet.Name = "MthlySummaryAllLedgers"
        ' The name is recorded only after the rename, so ShtArrangement holds the final sheet
        ' name.
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)

    End Sub

    ''' <summary>
    ''' Same flow as the all-ledger list, but it reads ledgers from LedgerUnderExpensesGroup into
    ''' the same Chlb_EM_Ledgers box, replacing any earlier list there.
    ''' </summary>
    Public Sub MonthlySummaryExpenseLedgersList()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Chlb_EM_Ledgers.Items.Clear()
        Try
            Dim conn As New System.Data.Odbc.OdbcConnection
            Dim dataT As New DataTable
            Try
                'Establish connection
                If IntPtr.Size = 4 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim strSQL As String
            strSQL = "Select $Name as [Name] From LedgerUnderExpensesGroup"
            conn.Open()
            Dim da As New Data.Odbc.OdbcDataAdapter(strSQL, conn)
            da.Fill(dataT)
            conn.Close()

            For Each r As DataRow In dataT.Rows
                If r(0) = Nothing Then
                    Continue For
                Else
                    If r(0).ToString().Contains("Profit & Loss A/c") Then
                        Continue For
                    Else
                        Chlb_EM_Ledgers.Items.Add(r(0))
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        EndProgressBar()
    End Sub

    ''' <summary>
    ''' Matches MonthlySummary_AllLedgers apart from the sheet name, so it extracts whatever was
    ''' last loaded into Chlb_EM_Ledgers.
    ''' </summary>
    Private Sub MonthlySummary_ExpenseLedgers()
        'The following part is to Select the item which is checked in AuditSummaries form.
        'And then Extract the details of the selected item separately.
        'Then the details are combined into same sheet.
        Ary_SelectedWorkSheetNames.Clear()
        For i = 0 To Chlb_EM_Ledgers.CheckedItems.Count - 1
            Selected_Item = Chlb_EM_Ledgers.CheckedItems(i).ToString()
            processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
            Extract_Monthly_Reports()
            EndProgressBar()
        Next
        CombineAllSheetIntoOne()
        'The following part is to AutoFit the columns of the combined Sheet.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Name = "MthlySummaryExpensesLedgers"
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
    End Sub

    ''' <summary>
    ''' Reads Chlb_EM_RevLedgers, so MonthlySummaryRevenueLedgersList must have filled it first.
    ''' </summary>
    Private Sub MonthlySummary_RevenueLedgers()
        'The following part is to Select the item which is checked in AuditSummaries form.
        'And then Extract the details of the selected item separately.
        'Then the details are combined into same sheet.
        Ary_SelectedWorkSheetNames.Clear()
        For i = 0 To Chlb_EM_RevLedgers.CheckedItems.Count - 1
            Selected_Item = Chlb_EM_RevLedgers.CheckedItems(i).ToString()
            processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
            Extract_Monthly_Reports()
            EndProgressBar()
        Next
        CombineAllSheetIntoOne()
        'The following part is to AutoFit the columns of the combined Sheet.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
            Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        Globals.ThisAddIn.Application.ActiveSheet.Name = "MthlySummaryRevenueLedgers"
        ShtArrangement.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
    End Sub

    Public Sub MonthlySummaryRevenueLedgersList()
        STartProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = False
        Globals.ThisAddIn.Application.DisplayAlerts = False

        Chlb_EM_RevLedgers.Items.Clear()
        Try
            Dim conn As New System.Data.Odbc.OdbcConnection
            Dim dataT As New DataTable
            Try
                'Establish connection
                If IntPtr.Size = 4 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    conn = New System.Data.Odbc.OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try

            Dim strSQL As String
            ' Only ledgers whose primary group is one of the six named income, expense, purchase
            ' or sales groups and whose opening balance is exactly 0 are returned. For example, a
            ' Sales Accounts ledger with a nonzero opening balance is left out.
            strSQL = "Select $Name As [Name] From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $OpeningBalance = 0"
            conn.Open()
            Dim da As New Data.Odbc.OdbcDataAdapter(strSQL, conn)
            da.Fill(dataT)
            conn.Close()

            For Each r As DataRow In dataT.Rows
                If r(0) = Nothing Then
                    Continue For
                Else
                    If r(0).ToString().Contains("Profit & Loss A/c") Then
                        Continue For
                    Else
                        ' Names go to Chlb_EM_RevLedgers rather than Chlb_EM_Ledgers, so loading
                        ' this list leaves the other box's selection untouched.
                        Chlb_EM_RevLedgers.Items.Add(r(0))
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
        EndProgressBar()
    End Sub
End Class
