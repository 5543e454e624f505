' Turns ledger data from a local ODBC data source into pick lists, and reshapes the transaction
' sheet in the Excel add-in. TransactionLogicWithMVF fills in each row's parent and primary group
' from the sheet named by Deleted_ShtName1 and freezes them as values. It then sorts the sheet and
' moves the two new columns next to column A. The three loaders each clear one checked list box,
' query one ledger collection, and refill the box. The checkbox handler lets the MVF option be
' ticked only while the transaction summary is ticked.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Friend WithEvents Chk_RevSelectLedgers As System.Windows.Forms.CheckedListBox

    ''' <summary>
    ''' Works on the sheet named by Org_SheetName through the active sheet, so each Select step
    ''' matters: later calls read ActiveSheet, Selection or ActiveCell.
    ''' </summary>
    Private Sub TransactionLogicWithMVF()
        Globals.ThisAddIn.Application.Sheets(Org_SheetName).Select()
        ' UsedRange row count is used as the last data row, e.g. 50 rows gives fills and sorts
        ' over rows 2 to 50; this holds only when the used range starts at row 1.
        Dim plastrow1 As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
        Try
            ' A sheet holding only the placeholder text is left untouched; the Try lets a non-text
            ' A1 value fall through to normal processing.
            If Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Value = "No Records Found" Then Exit Sub
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("N1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "Parent"
        Globals.ThisAddIn.Application.ActiveSheet.Range("O1").Select()
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "PrimaryGroup"
        Globals.ThisAddIn.Application.ActiveSheet.Range("N2").Select()
        ' From column N, RC[-13] points at column A of the same row, so the ledger in A is matched
        ' exactly (last argument 0) in rows 2 to LedgersCnt of columns 1–3, and column 2 of the
        ' match is returned.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-13]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,2,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("O2").Select()
        ' Same lookup from column O, where RC[-14] again means column A; it returns column 3 of
        ' the match.
        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=VLOOKUP(RC[-14]," & Deleted_ShtName1 & "!R2C1:R" & LedgersCnt & "C3,3,0)"
        Globals.ThisAddIn.Application.ActiveSheet.Range("N2:O2").Select()

        Try
            ' Copies the row-2 formulas down to the last row; the Try lets a failed fill pass,
            ' e.g. when the sheet has only one data row.
            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("N2:O" & plastrow1))
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.ActiveSheet.Range("N2:O" & plastrow1 & "").Select()
        Globals.ThisAddIn.Application.Selection.Copy()
        Globals.ThisAddIn.Application.ActiveSheet.Range("N2").Select()
        ' Pasting the values over the formulas keeps the results fixed once the lookup sheet
        ' changes or the columns are moved below.
        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Microsoft.Office.Interop.Excel.Constants.xlNone, SkipBlanks:=False, Transpose:=False)
        Globals.ThisAddIn.Application.CutCopyMode = False
        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
        Globals.ThisAddIn.Application.Selection.AutoFilter()

        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Clear()
        ' Rows are ordered by column M, largest first, with row 1 kept as a header because the
        ' sort range is A1 to O of the last row.
        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range("M2:M" & plastrow1), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlDescending, DataOption:=XlSortDataOption.xlSortNormal)
        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(Org_SheetName).Sort
            .SetRange(Globals.ThisAddIn.Application.ActiveSheet.Range("A1:O" & plastrow1))
            .Header = XlYesNoGuess.xlYes
            .MatchCase = False
            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .SortMethod = XlSortMethod.xlPinYin
            .Apply()
        End With

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveSheet.Columns("N:O").Select()
            ' Ledgers with no match show #N/A from VLOOKUP; whole-cell replacement blanks only
            ' those cells. DisplayAlerts is off so Excel shows no prompt when nothing is replaced.
            Globals.ThisAddIn.Application.Selection.Replace(What:="#N/A", Replacement:="", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Columns("N:O").Select()
            Globals.ThisAddIn.Application.Selection.Cut()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            ' Inserting the cut N:O at column B puts Parent and PrimaryGroup in B and C and shifts
            ' the original columns from B onward two places right.
            Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)
            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
        Catch ex As Exception
        End Try

    End Sub
#Region "TransactionSummary"
    Private Sub Chk_TransactionSummary_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_TransactionSummary.CheckedChanged
        If Chk_TransactionSummary.Checked = True Then
            ' The MVF option only applies together with the summary, so it is enabled only while
            ' the summary box is ticked.
            Chk_TS_MVF.Enabled = True
        ElseIf Chk_TransactionSummary.Checked = False Then
            ' Unticking before disabling makes sure no hidden MVF choice stays selected.
            Chk_TS_MVF.Checked = False
            Chk_TS_MVF.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Lists every ledger in the data source.
    ''' </summary>
    Private Sub LoadValidLedger1()
        Chk_SelectLedger1.Items.Clear()

        Try
            Dim Pconnection As New OdbcConnection
            Dim Preader As DataTable = New DataTable
            Try
                ' IntPtr.Size tells whether the process is 32-bit (4) or 64-bit (8). Each size
                ' picks its own DSN, because an ODBC data source must match the bitness of the
                ' process.
                If IntPtr.Size = 4 Then
                    Pconnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Pconnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim FetchLedger = "Select $Name as [Name] From  ListofAllLedgers"
            ' The connection is opened only for the fill, and closed before the rows are walked.
            Pconnection.Open()
            Dim PAdapter As OdbcDataAdapter = New OdbcDataAdapter(FetchLedger, Pconnection)
            PAdapter.Fill(Preader)
            Pconnection.Close()
            For Each Prow As DataRow In Preader.Rows
                ' Blank names are skipped, and so is any name containing the profit and loss
                ' account text, so that ledger never becomes a choice. Any error in connecting or
                ' reading ends the load and keeps the items already added.
                If Prow(0) = Nothing Then
                    Continue For
                End If
                If Prow(0).ToString.Contains("Profit & Loss A/c") Then
                    Continue For
                End If
                Chk_SelectLedger1.Items.Add(Prow(0))
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same load as LoadValidLedger1, but it reads only the ledgers of the expenses-group
    ''' collection into Chk_SelectLedger.
    ''' </summary>
    Private Sub LoadValidLedger()
        Chk_SelectLedger.Items.Clear()
        Try
            Dim Pconnection As New OdbcConnection
            Dim Preader As DataTable = New DataTable
            Try
                If IntPtr.Size = 4 Then
                    Pconnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Pconnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            Dim TRADEPARTYQRY = "Select $Name As [Name] From LedgerUnderExpensesGroup"
            Pconnection.Open()
            Dim PAdapter As OdbcDataAdapter = New OdbcDataAdapter(TRADEPARTYQRY, Pconnection)
            PAdapter.Fill(Preader)
            Pconnection.Close()
            For Each Prow As DataRow In Preader.Rows
                If Prow(0) = Nothing Then
                    Continue For
                End If
                If Prow(0).ToString.Contains("Profit & Loss A/c") Then
                    Continue For
                End If
                Chk_SelectLedger.Items.Add(Prow(0))
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub LoadValidLedgerRevenue()
        Chk_RevSelectLedgers.Items.Clear()
        Try
            Dim Pconnection As New OdbcConnection
            Dim Preader As DataTable = New DataTable
            Try
                If IntPtr.Size = 4 Then
                    Pconnection = New OdbcConnection("DSN=TallyODBC_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                ElseIf IntPtr.Size = 8 Then
                    Pconnection = New OdbcConnection("DSN=TallyODBC64_9000;PORT=9000;DRIVER=Tally ODBC Driver;SERVER={(local)}")
                End If
            Catch ex As Exception
            End Try
            ' Keeps only ledgers whose primary group is one of the six purchase, sales, direct or
            ' indirect income and expense groups, and whose opening balance is zero.
            Dim FetchLedger = "Select $Name As [Name] From ListofAllLedgers Where ($_PrimaryGroup = 'Direct Expenses' Or $_PrimaryGroup = 'Direct Incomes' Or $_PrimaryGroup = 'Indirect Expenses' Or $_PrimaryGroup = 'Indirect Incomes' Or $_PrimaryGroup = 'Purchase Accounts' Or $_PrimaryGroup = 'Sales Accounts') And $OpeningBalance = 0"
            Pconnection.Open()
            Dim PAdapter As OdbcDataAdapter = New OdbcDataAdapter(FetchLedger, Pconnection)
            PAdapter.Fill(Preader)
            Pconnection.Close()
            For Each Prow As DataRow In Preader.Rows
                If Prow(0) = Nothing Then
                    Continue For
                End If
                If Prow(0).ToString.Contains("Profit & Loss A/c") Then
                    Continue For
                End If
                Chk_RevSelectLedgers.Items.Add(Prow(0))
            Next
        Catch ex As Exception
        End Try

    End Sub
#End Region

End Class
