' Reads the ledger master table through an ODBC data source with ADODB, then places the rows on a
' new worksheet through an Excel QueryTable, and relabels, formats, filters and sorts them. The
' steps run in a fixed order: open the connection, open the recordset, add the sheet, bind the
' QueryTable to the recordset, refresh it, then close the connection. If the connection or the
' query fails, a message is shown and the sub returns before any sheet is created. Afterwards the
' shared GFName, CurrentSheetName and cDs hold this run's sheet name and a fresh DataSet.
Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Data.OleDb
Imports System.Management
Imports T_CAAT.GlobalVariable1
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports Microsoft.Win32.TaskScheduler
Imports System.Runtime
Imports System.Net.Mail
Imports Newtonsoft.Json

Partial Public Class Frm_MasterInfo4SchIII
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a new sheet of expense ledgers from the ODBC source, using the default field list.
    ''' It then formats the sheet, adds filters and sorts the data.
    ''' Errors after the connection is made are caught and do not reach the caller.
    ''' </summary>
    Public Sub Accounting_ExpenseLedger()
        ' The outer Try has an empty Catch, so nothing raised inside ever reaches the caller. The
        ' inner Catch also ends the progress display.
        Try
            Try
                Dim TmpQryTbl As Excel.QueryTable
                Dim StrExpFlds As String = Nothing

                Dim StrTbl As String

                ' The order of these 20 fields fixes worksheet columns A to T. The headings, the
                ' K:M flag conversion and the E:I, D:J and Q:T formatting below all rely on it.
                ' The "as [..]" parts give the last six columns plain names.
                StrExpFlds = "$Name,$Parent,$_PrimaryGroup,$OpeningBalance,$_ClosingBalance,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance,$AlteredOn,$IsBillWiseOn,$IsCostCentresOn,$IsTDSExpense,$$Alias,$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess]"

                StrTbl = "LedgerUnderExpensesGroup"

                PRISAREX_PF.processThread.Show("Loading Expense Ledgers Results...Please Wait")

                Dim objConn2 As Object = Nothing
                Dim objRS As Object = Nothing

                Try
                    ' The DSN is chosen by process bitness, because IntPtr.Size is 4 in a 32-bit
                    ' process and 8 in a 64-bit one, and ODBC data sources are registered
                    ' separately for each.
                    If IntPtr.Size = 4 Then
                        '32-bit
                        objConn2 = CreateObject("ADODB.Connection")
                        objConn2.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        '64-bit
                        objConn2 = CreateObject("ADODB.Connection")
                        objConn2.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open is reported to the user as the source not being open.
                    ' Before leaving, the progress display is ended and screen updating is turned
                    ' back on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Exit Sub
                End Try

                Try
                    ' Each HttpReplace call has its errors swallowed, so a failure there never
                    ' stops the import.
                    HttpReplace()
                Catch ex As Exception

                End Try

                Dim intSys As Integer = 1
                Try
                    objRS = CreateObject("ADODB.Recordset")
                    ' A CursorLocation of 3 is ADO's client-side cursor. The Open arguments 1 and
                    ' 3 below are a keyset cursor and optimistic locking.
                    objRS.CursorLocation = 3

                    objRS.Open("Select " & StrExpFlds & " from  " & StrTbl & " ", objConn2, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' The connection is already open here, so it is closed before the same message
                    ' is shown and the sub exits.
                    objConn2.Close()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                GFName = "Expense Ledgers"

                ' Sheets.Add makes the new sheet active. Every ActiveSheet reference from here on
                ' means this new sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Expense_Ledgers"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    ' Excel rejects a name that is already in use, so the fallback appends the
                    ' current millisecond, 0 to 999, for example "Mst_Expense_Ledgers_427".
                    ' CurrentSheetName records whichever name was actually applied.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Expense_Ledgers_" & Now().Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try

                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                Try
                    ' The QueryTable takes the open recordset as its connection and writes from
                    ' A1. The rows only arrive when Refresh runs.
                    TmpQryTbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

                    cDs = New DataSet
                    TmpQryTbl.Refresh()
                Finally
                    ' The Finally closes the connection whether or not Refresh succeeded.
                    objConn2.Close()
                    objConn2 = Nothing
                End Try

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' This range runs from A1 to the last filled header cell to its right, so only
                    ' the header row is searched. With xlPart, "$_ClosingBalance" becomes
                    ' "_ClosingBalance".
                    Dim nColScanRg = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))

                    nColScanRg.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' Columns K to M hold the 11th to 13th fields, the three IsBillWiseOn,
                    ' IsCostCentresOn and IsTDSExpense flags.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("K:M").Select()
                    ' The match is on the whole cell, so only cells holding exactly 1, -1 or 0
                    ' change, and "1" never touches the "-1" cells.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlWhole, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.Cells(1, 1).select()

                    ' The headings of the fixed field list.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Ledger Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent Group"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Prev. Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Prev. Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Altered On"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Is Bill-Wise On"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Is CostCentres On"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Is TDS Expense"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Alias"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "HSNDescription"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "HSNCode"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "IGST"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "CGST"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "SGST"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Cess"

                    ' ColorIndex 4 is green in the default palette.
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes everything above it, so the
                    ' header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    ' The header row is centred, which overrides the left alignment applied to the
                    ' used range above.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' The columns are autofitted a second time because bold text is wider and
                    ' could otherwise be cut off.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("E:I").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        ' The row-2 range is widened to the whole of columns D to J, Opening
                        ' Balance through Altered On, before right alignment is set.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:J2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Catch ex As Exception

                    End Try

                    Try
                        ' Q to T are the IGST, CGST, SGST and Cess columns, right-aligned with the
                        ' Comma style.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("Q2:T2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter on A1 applies to the contiguous region around it, which is
                        ' the whole table.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try

                    Try
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    Try
                        ' Row 2 is taken as empty when its first five cells are all blank. For
                        ' example, a query that returns only the header row leaves A2:E2 blank, so
                        ' the grid up to XFD1048576, the last cell, is cleared and the message is
                        ' written in A1.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception

                    End Try

                    'Working on MasterFile (Sorting)

                    Try
                        ' Sorting_Data runs last, after the headings and empty check, and its
                        ' errors are ignored.
                        Call Sorting_Data()
                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' A failure in any formatting step lands here: the progress display is ended
                    ' and Excel alerts are turned back on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

            Catch ex As Exception
                ' Errors from the sheet and QueryTable steps end the progress display here and go
                ' no further.
                EndProgressBar()
            End Try
        Catch ex As Exception

        End Try
    End Sub

End Class
