Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummarise_Report
    Inherits System.Windows.Forms.Form

    Private Sub TransactionLogicWithMVF()
        'Key Fields: Date, V.Type, V. No, Particulars, Amount, Debit, Cedit, Group, PrimaryGroup
        Dim UsedrowCnt As Integer
        Globals.ThisAddIn.Application.Sheets(Org_SheetName).Select()
        ' This counts rows before N:O are added. It equals the last row only if the data starts in
        ' row 1.
        UsedrowCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Globals.ThisAddIn.Application.ActiveSheet.Range("N1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("O1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        ' Populate Vlookup Formula for N2:O2 cells and Select a dragged cells and paste as Values Only Option
        ' $Parent field
        Globals.ThisAddIn.Application.ActiveSheet.Range("N2").Select()
        ' From column N, RC[-13] is column A, so the ledger name in A is looked up in columns 1 to
        ' 3 of Deleted_ShtName1, rows 2 to LedgersCnt. The match is exact, so unmatched names give
        ' #N/A. LedgersCnt must be the last data row of that sheet, or later ledgers are never
        ' found.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-13]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        ' $PrimaryGroup
        Globals.ThisAddIn.Application.ActiveSheet.Range("O2").Select()
        ' From column O, RC[-14] is also column A. Column 3 of the same table gives the primary
        ' group.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-14]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        ' Select and go to autofill the Formula for entire associated Colums (Ledgers)
        Globals.ThisAddIn.Application.ActiveSheet.Range("N2:O2").Select()
        Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("N2:O" & UsedrowCnt))
        ' Select and Copy the Formula dragged cells and paste as Values Only Option to its values
        Globals.ThisAddIn.Application.ActiveSheet.Range("N2:O" & UsedrowCnt & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("N2").Select()
        ' Pasting values fixes the lookup results, so the sort and the #N/A replacement work on
        ' plain values, not live formulas.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=Excel.XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        ' Apply the filter for if the Ledger Name with any amount change to zero '0' that row of enitre rows replace with Blank Space
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
        ' Called with no arguments, AutoFilter toggles. If the sheet already has a filter, this
        ' removes it.
        Globals.ThisAddIn.Application.Selection.AutoFilter()
        ' Now, Use the Sort in conjection of macro on Debit Column (M) and Credit Column (N=0)
        ' That colum with Zero Amount change to ## value (Which come from $Parent formula)Delete or replace with Blank Space
        'for Debit (M) Columns
        ' Sort entire columns (A1:O) in descending order.
        ' Selection of a $Parent Column with #N/A and replace it into Blank space
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("M2:M" & UsedrowCnt), SortOn:=Excel.XlSortOn.xlSortOnValues _
        , Order:=Excel.XlSortOrder.xlDescending, DataOption:=Excel.XlSortDataOption.xlSortNormal)
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
            ' The range must include N:O so the lookup results move with their rows. Row 1 stays
            ' in place as the header.
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:O" & UsedrowCnt))
            .Header = Excel.XlYesNoGuess.xlYes
            .MatchCase = False
            .Orientation = Excel.Constants.xlTopToBottom
            .SortMethod = Excel.XlSortMethod.xlPinYin
            .Apply()
        End With
        Try
            ' Alerts are turned off so Replace shows no prompt. This method leaves them off.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("N:O").Select()

            ' xlWhole blanks only cells whose entire value is #N/A. Any failure here is ignored
            ' and the sort result is kept.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=Excel.XlLookAt.xlWhole, _
            SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
            ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
            '19/1/2022
        Catch ex As Exception
        End Try

        ' Now AutoFit all columns
        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

    End Sub

    Private Sub Chk_TransactionSummary_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransactionSummary.CheckedChanged
        If Chk_TransactionSummary.Checked = True Then
            Chk_TS_MVF.Enabled = True
        ElseIf Chk_TransactionSummary.Checked = False Then

            ' Unchecking the summary also clears the option, so it can never stay checked while
            ' disabled.
            Chk_TS_MVF.Checked = False

            Chk_TS_MVF.Enabled = False

        End If
    End Sub

    Private Sub LoadValidLedger1() 'Update code 23/02/2022
        ' The list is cleared first, so a failed load leaves it empty rather than showing old
        ' ledgers.
        Chk_SelectLedger1.Items.Clear()
        Try
            Dim cn1 As New OdbcConnection
            Dim sda As OdbcDataAdapter
            Dim dt1 As New DataTable
            Dim strSQL As String
            Try
                ' The DSN is chosen to match the process bitness. For any other pointer size no
                ' connection string is set, Open throws, and the list stays empty.
                If IntPtr.Size = 4 Then
                    cn1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    cn1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            strSQL = "Select $Name as [Name] From  ListofAllLedgers"

            cn1.Open()
            Try
                sda = New OdbcDataAdapter(strSQL, cn1)
                sda.Fill(dt1)
            Finally
                cn1.Close()
            End Try
            For Each row1 As DataRow In dt1.Rows
                ' Blank names and any name containing "Profit & Loss A/c" are skipped.
                If IsDBNull(row1(0)) OrElse row1(0) = Nothing Then
                ElseIf row1(0).ToString.Contains("Profit & Loss A/c") Then
                Else
                    Chk_SelectLedger1.Items.Add(row1(0))
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub LoadValidLedger() 'Update code 23/02/2022
        Chk_SelectLedger.Items.Clear()
        Try
            Dim cn1 As New OdbcConnection
            Dim sda As OdbcDataAdapter
            Dim dt1 As New DataTable
            Dim strSQL As String
            Try
                If IntPtr.Size = 4 Then
                    cn1 = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    cn1 = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' Only ledgers under the expenses group are read. Otherwise this matches
            ' LoadValidLedger1.
            strSQL = "Select $Name As [Name] From LedgerUnderExpensesGroup"

            cn1.Open()
            Try
                sda = New OdbcDataAdapter(strSQL, cn1)
                sda.Fill(dt1)
            Finally
                cn1.Close()
            End Try
            For Each row1 As DataRow In dt1.Rows
                If IsDBNull(row1(0)) OrElse row1(0) = Nothing Then
                ElseIf row1(0).ToString.Contains("Profit & Loss A/c") Then
                Else
                    Chk_SelectLedger.Items.Add(row1(0))
                End If
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
