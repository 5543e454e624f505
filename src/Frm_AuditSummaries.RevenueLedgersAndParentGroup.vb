' Fills the revenue-ledger checklist and adds Parent and PrimaryGroup columns to the active
' summary sheet, both from ledger masters read over the Tally ODBC source. Each method picks the
' 32-bit or 64-bit DSN by process bitness, fills a DataTable, closes the connection and then works
' from the table. Failures are swallowed. The checklist then stays empty, and the sheet still gets
' its two headed columns but no values.
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills Chlb_ColumnarRev with the revenue ledgers, the list LoadValidLedgerRevenue offers,
    ''' as Col_LoadLedger fills Chlb_Columnar with the expense ledgers.
    ''' </summary>
    Private Sub Col_LoadLedger4Revenue()
        ' Cleared before the Try, so a failed query leaves the list empty rather than stale.
        Chlb_ColumnarRev.Items.Clear()
        Try
            Dim TY_Connection1 As New OdbcConnection
            Dim TY_DataTable1 As New System.Data.DataTable
            ' Any pointer size other than 4 falls to the 64-bit DSN.
            If IntPtr.Size = 4 Then
                TY_Connection1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            Else
                TY_Connection1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            ' The parentheses make the zero-opening-balance test apply to all six primary groups,
            ' not just the last one.
            Dim TY_Query1 As String = "Select $Name As [Name] From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $OpeningBalance = 0"
            TY_Connection1.Open()
            Dim TY_Adapter1 As New OdbcDataAdapter(TY_Query1, TY_Connection1)
            TY_Adapter1.Fill(TY_DataTable1)
            TY_Connection1.Close()
            For Each ROW As DataRow In TY_DataTable1.Rows
                ' Blank names and any name containing the Profit & Loss ledger's name are not
                ' offered.
                If IsDBNull(ROW(0)) OrElse ROW(0).ToString = "" Then Continue For
                If ROW(0).ToString.Contains("Profit & Loss A/c") Then Continue For
                Chlb_ColumnarRev.Items.Add(ROW(0))
            Next
        Catch EX As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Inserts Parent and PrimaryGroup at E:F of the active summary sheet (ledger names in column
    ''' A, four summary columns A:D), each looked up from the ledger masters; the callers then move
    ''' the two columns next to the name.
    ''' </summary>
    Private Sub Add_ParentAndPrimaryGroup()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False
        ' Keys ignore case, so a sheet name that differs only in case still matches.
        Dim Groups As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
        Try
            Dim TY_Connection1 As New OdbcConnection
            Dim TY_DataTable1 As New System.Data.DataTable
            If IntPtr.Size = 4 Then
                TY_Connection1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            Else
                TY_Connection1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
            End If
            TY_Connection1.Open()
            Dim TY_Adapter1 As New OdbcDataAdapter("Select $Name, $Parent, $_PrimaryGroup From ListofAllLedgers", TY_Connection1)
            TY_Adapter1.Fill(TY_DataTable1)
            TY_Connection1.Close()
            For Each ROW As DataRow In TY_DataTable1.Rows
                ' If a name appears twice, the later row overwrites the earlier one.
                Groups(ROW(0).ToString) = New String() {ROW(1).ToString, ROW(2).ToString}
            Next
        Catch ex As Exception
        End Try
        Try
            Dim Sht As Object = Globals.ThisAddIn.Application.ActiveSheet
            ' The row count is taken before the insert and assumes the used range starts at row 1.
            Dim LastRow As Integer = Sht.UsedRange.Rows.Count
            Sht.Columns("E:F").Insert(Shift:=Excel.XlDirection.xlToRight, CopyOrigin:=Excel.XlInsertFormatOrigin.xlFormatFromLeftOrAbove)
            Sht.Range("E1").Value = "Parent"
            Sht.Range("F1").Value = "PrimaryGroup"
            For r As Integer = 2 To LastRow
                ' An empty cell gives Nothing and is skipped. Names not found in Groups leave E
                ' and F blank on that row.
                Dim LedName As String = CStr(Sht.Cells(r, 1).Value)
                If LedName IsNot Nothing AndAlso Groups.ContainsKey(LedName) Then
                    Sht.Cells(r, 5).Value = Groups(LedName)(0)
                    Sht.Cells(r, 6).Value = Groups(LedName)(1)
                End If
            Next
            Sht.Range("A1").Select()
        Catch ex As Exception
        End Try
    End Sub

End Class
