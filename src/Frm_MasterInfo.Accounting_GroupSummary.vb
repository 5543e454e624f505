' Reads the group master records from an ODBC data source through an ADODB recordset and lays them
' out on a new worksheet as a formatted group summary. The single method opens the connection and
' queries the Groups table for a fixed field list. It drops the recordset into an Excel QueryTable
' at A1, then relabels the headers, turns flag columns into Yes/No and styles the sheet. If the
' first data row comes back blank, it leaves a "No Records Found" note instead. Every step after
' Sheets.Add works on Excel's active sheet and selection, so the order of selecting and then
' acting matters throughout.
Imports System.Data.OleDb
Imports System.Net.WebRequestMethods

Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel
Imports System.Windows

Partial Public Class Frm_MasterInfo


    ''' <summary>
    ''' Progress bar, sheet naming and cleanup all rely on shared members of the partial class
    ''' (STartProgressBar, EndProgressBar, HttpReplace, Delimiters, GFName, CurrentSheetName, cDs).
    ''' The outer Try discards any exception that escapes the inner handlers, so failures end
    ''' quietly.
    ''' </summary>
    Public Sub Accounting_GroupSummary()
        Try
            Dim ObjConnect As Object = Nothing
            Dim objRs As Object = Nothing
            Try
                Dim Varabc1 As String = Nothing
                Dim VarFinal As String = Nothing
                ' The order of these 27 fields fixes the sheet's column order A through AA.
                ' Columns 3 to 17 (C:Q) hold the amounts and 18 to 27 (R:AA) hold the flags, and
                ' the formatting further down depends on that mapping.
                Varabc1 = "$Parent,$_PrimaryGroup,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance,$_OpeningBalance,$_ClosingBalance,$_CreditTotals,$_DebitTotals,$_DebitClosingBalance,$_CreditClosingBalance,$_DebitOpeningBalance,$_CreditOpeningBalance,$_OverdueBills,$_CashInFlow,$_CashOutFlow,$IsBillWiseOn,$IsCostCentresOn,$IsSubLedger,$IsRevenue,$AffectsGrossProfit,$IsDeemedPositive,$TrackNegativeBalances,$_IsReserved,$_HasBillwise,$_HasCostCentres"
                VarFinal = "Groups"

                STartProgressBar()

                Dim ThisQueryTable As Excel.QueryTable

                Try
                    ' The DSN is chosen by process bitness: a 4-byte IntPtr means a 32-bit process
                    ' and the first DSN, an 8-byte IntPtr means 64-bit and the second.
                    If IntPtr.Size = 4 Then
                        ObjConnect = CreateObject("ADODB.Connection")
                        ObjConnect.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        ObjConnect = CreateObject("ADODB.Connection")
                        ObjConnect.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    ' When the connection cannot open, the method restores screen updating, shows
                    ' the message and exits. The Finally block below still runs.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    'Http Code Start here
                    HttpReplace()

                Catch ex As Exception

                End Try

                Dim ReportSql1 As Integer = 1

                Try
                    objRs = CreateObject("ADODB.Recordset")
                    ' A client-side cursor is used, and the Open arguments 1 and 3 are ADO's
                    ' keyset cursor and optimistic lock values. The resulting SQL reads "Select
                    ' $Parent,...,$_HasCostCentres from  Groups ".
                    objRs.CursorLocation = 3  ' use CursorLocationEnum.adUseClient
                    objRs.Open("Select " & Varabc1 & " from  " & VarFinal & " ", ObjConnect, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' Any failure while running the query is reported with the same message as a
                    ' failed connection.
                    EndProgressBar()
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


                GFName = "Group Summary"

                ' Sheets.Add makes the new sheet active, so every later ActiveSheet call targets
                ' it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()


                ' Excel rejects a sheet name that already exists in the workbook. In that case the
                ' fallback appends the current millisecond, for example "Mst_Group_Summary_437".
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Group_Summary"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Group_Summary" & "_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The QueryTable is bound directly to the open recordset with A1 as its
                ' destination. Refresh writes the field names into row 1 and one row per group
                ' below them.
                ThisQueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                ThisQueryTable.Refresh()


                ' The connection is closed once the data is on the sheet. Setting it to Nothing
                ' makes the Finally block skip it, while the recordset stays open until Finally
                ' closes it.
                ObjConnect.Close()
                ObjConnect = Nothing


                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select

                    ' The selection extends from A1 to the last contiguous filled cell to the
                    ' right, which is the header row of field names.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()

                    ' Removes the "$" prefix from the field names in that row. The explicit labels
                    ' written further down then replace those names.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.ActiveSheet.Range("R:AA").Select()

                    ' xlWhole matches only cells whose entire value is the search text. So 1 and
                    ' -1 both become "Yes" and 0 becomes "No", while text headers and other values
                    ' in R:AA are left alone. A "-1" cell is not hit by the "1" pass because the
                    ' match must be whole.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=XlLookAt.xlWhole, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).select

                    ' These labels follow the field order of the query, one per column from A (1)
                    ' to AA (27). Changing the field list means changing these in step.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Prev. Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Prev. Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Closing Balance"

                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Credit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Debit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Debit Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Credit Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Debit Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Credit Opening Balance"

                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Overdue Bills"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Cash InFlow"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Cash OutFlow"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Is Bill-Wise On"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Is Cost Centres On"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Is Sub-Ledger"
                    Globals.ThisAddIn.Application.Cells(1, 21).value = "Is Revenue"
                    Globals.ThisAddIn.Application.Cells(1, 22).value = "Affects Gross Profit"
                    Globals.ThisAddIn.Application.Cells(1, 23).value = "Is Deemed Positive"
                    Globals.ThisAddIn.Application.Cells(1, 24).value = "Track Negative Balances"
                    Globals.ThisAddIn.Application.Cells(1, 25).value = "Is Reserved"
                    Globals.ThisAddIn.Application.Cells(1, 26).value = "Has Bill-wise"
                    Globals.ThisAddIn.Application.Cells(1, 27).value = "Has Cost Centres"

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft

                    ' With row 2 selected, FreezePanes freezes everything above it, so the header
                    ' row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).entirerow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).entirerow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    Try 'SHOW in NUMBER format
                        ' The built-in "Comma" style and right alignment go to the amount columns
                        ' C:Q only, leaving text and flag columns as they are.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:Q").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("C:Q").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Catch ex As Exception

                    End Try

                    Try 'FILTER ROWS
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter on A1 applies to the contiguous data block around it, which
                        ' puts filter buttons on the header row.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try

                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    Try
                        ' An empty query result leaves row 2 blank, and the test checks its first
                        ' five cells. Because it uses And rather than AndAlso, all five cells are
                        ' always read.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            ' A1:XFD1048576 is the full grid of a modern worksheet, so the headers
                            ' are cleared too before the note is written.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()

                        End If

                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    ' Alerts stay off on the normal path. Only the error branch below switches
                    ' them back on.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
            Finally
                ' A State other than 0 means the object is not closed. On the success path only
                ' the recordset is still open, because the connection was closed and cleared
                ' earlier, while the early exits can leave both open.
                If objRs IsNot Nothing AndAlso objRs.State <> 0 Then objRs.Close()
                If ObjConnect IsNot Nothing AndAlso ObjConnect.State <> 0 Then ObjConnect.Close()
            End Try

        Catch ex As Exception

        End Try

    End Sub

End Class
