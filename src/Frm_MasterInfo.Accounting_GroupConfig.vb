' Reads the Groups table from a Tally ODBC data source into a new Excel worksheet and formats it
' as a report. Accounting_GroupConfig picks a field list from the radio buttons: either a fixed
' default list or the shared GlobalVariable1.TCAAT_DisplayFldList3. It opens an ADODB connection
' whose DSN matches the process bitness, opens a recordset on it and hands that recordset to an
' Excel QueryTable anchored at A1. After the refresh it closes both ADO objects, then cleans the
' headers, maps 1/-1/0 to Yes/No, labels the default columns and applies layout, filtering and the
' shared GlobalVariable1 helpers and Sorting_Data. Connection failures end the progress bar and
' show a message, while many later steps ignore their own errors.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Tools.Excel
Imports System.Data
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub Accounting_GroupConfig()
        Try
            Dim ODBCConn As Object = Nothing
            Dim ODBCRs As Object = Nothing
            Try
                Dim includedflds As String = Nothing
                Dim CTableName As String = Nothing
                Dim qt As Microsoft.Office.Interop.Excel.QueryTable
                Dim coll As Integer

                If Rb_Default.Checked = True Then
                    ' The field names carry a $ prefix, and any $ that reaches the header row is
                    ' stripped later, so for example "$Name" would show as "Name".
                    includedflds = "$Name,$Parent,$_PrimaryGroup,$IsBillWiseOn,$IsCostCentresOn,$IsSubLedger,$IsRevenue,$AffectsGrossProfit,$IsDeemedPositive,$TrackNegativeBalances,$_IsReserved,$_HasBillwise,$_HasCostCentres,$$Alias"
                ElseIf Rb_Display_Flds.Checked = True Then
                    ' Builds a comma-separated list with a trailing comma, so ["$Name","$Parent"]
                    ' gives "$Name,$Parent,". If the list has zero entries, includedflds stays
                    ' Nothing and the check below stops before anything is opened.
                    For i As Integer = 0 To GlobalVariable1.TCAAT_DisplayFldList3.Count - 1
                        includedflds = includedflds & GlobalVariable1.TCAAT_DisplayFldList3(i).ToString() & ","
                    Next
                    If includedflds Is Nothing Then
                        MessageBox.Show("Please select at least one field to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    includedflds = includedflds.TrimEnd(",")
                End If
                CTableName = "Groups"
                ' The progress display starts here, so each exit path from this point on calls
                ' EndProgressBar.
                PRISAREX_PF.processThread.Show("Loading Group Config Results...Please Wait")
                ODBCConn = Nothing
                ODBCRs = Nothing
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' chosen matches the bitness of the running Excel process.
                    If System.IntPtr.Size = 4 Then
                        ODBCConn = CreateObject("ADODB.Connection")
                        ODBCConn.Open("DSN=TallyODBC_9000;")
                    ElseIf System.IntPtr.Size = 8 Then
                        ODBCConn = CreateObject("ADODB.Connection")
                        ODBCConn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                coll = 1

                Try
                    ODBCRs = CreateObject("ADODB.Recordset")
                    ' In ADO, 3 is adUseClient, and the Open arguments 1 and 3 are adOpenKeyset
                    ' and adLockOptimistic.
                    ODBCRs.CursorLocation = 3
                    ODBCRs.Open("Select " & includedflds & " from  " & CTableName & " ", ODBCConn, 1, 3)
                Catch ex As Exception
                    ' The connection opened successfully above, so it is closed before leaving
                    ' when the query itself fails.
                    If ODBCConn IsNot Nothing Then ODBCConn.Close()
                    GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    Call GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
                GlobalVariable1.GFName = "Group Config"
                ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference in
                ' this method targets that sheet.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Renaming fails when a sheet with this name already exists. The fallback
                    ' appends the current millisecond, giving a name such as
                    ' Mst_All_GroupConfig_347.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_All_GroupConfig"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_All_GroupConfig" & "_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try

                Try
                    Call GlobalVariable1.Delimiters()
                Catch ex As Exception
                End Try

                ' The QueryTable reads from the open recordset, so the recordset and connection
                ' are closed only after Refresh has written the rows, with the header row in row
                ' 1.
                qt = Globals.ThisAddIn.Application.ActiveSheet.QueryTables.Add(Connection:=ODBCRs, Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("A1"))
                GlobalVariable1.cDs = New DataSet
                qt.Refresh()
                ODBCRs.Close()
                ODBCRs = Nothing
                ODBCConn.Close()
                ODBCConn = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' Extends the selection from A1 rightward to the last contiguous cell, which
                    ' limits the $ removal to the header row.
                    Dim y = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                    y.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' Turns a used-range address such as "$A$1:$N$40" into "$A$2:$N$40", so the
                    ' value replacements below skip the header row.
                    Dim cellvaluess As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.usedrange.address)
                    cellvaluess = cellvaluess.Replace("$A$1", "$A$2")
                    Globals.ThisAddIn.Application.ActiveSheet.Range(cellvaluess).Select()

                    ' Whole-cell matching changes only cells that are exactly 1, -1 or 0, so a
                    ' value like "10" or "0.5" is left alone. Both 1 and -1 become Yes.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlWhole, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' Fixed captions apply only to the default field order. Custom selections keep
                    ' their stripped field names as headers.
                    If Rb_Default.Checked = True Then
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Is Bill-Wise On"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Is Cost Centres On"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Is Sub-Ledger"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Is Revenue"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Affects Gross Profit"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Is Deemed Positive"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Track Negative Balances"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Is Reserved"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Has Bill-wise"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "Has Cost Centres"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = ("Alias")
                    End If

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes the header row above it.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try

                        ' AutoFilter applied from A1 covers the contiguous data region around it.
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try
                    Try
                        Call GlobalVariable1.HormoniseColName()
                    Catch ex As Exception
                    End Try
                    Try
                        ' When the first five cells of row 2 are all empty, the query is treated
                        ' as having returned no rows. The whole sheet grid is then cleared and
                        ' replaced by a single message.
                        If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing) And (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        ' Sorting runs last, after headers are final and the empty-result check
                        ' has run.
                        Call Sorting_Data()
                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                Catch ex As Exception
                    ' A formatting failure ends the progress bar and restores alerts without
                    ' showing a message, leaving the sheet as far as it got.
                    Call GlobalVariable1.EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

            Catch ex As Exception
                ' ODBCRs and ODBCConn are set to Nothing right after a successful close, so this
                ' handler closes only the objects still open when the error occurred.
                Call GlobalVariable1.EndProgressBar()
                If ODBCRs IsNot Nothing Then ODBCRs.Close()
                If ODBCConn IsNot Nothing Then ODBCConn.Close()
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End Try
        Catch ex As Exception
        End Try
    End Sub

End Class
