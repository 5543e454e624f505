' Builds an Excel worksheet listing debtor ledgers whose opening balance equals their closing
' balance and that show no cash inflow or no cash outflow. It reads these ledgers through an ODBC
' data source using ADODB. An Excel QueryTable then writes the recordset onto a new sheet, and the
' sheet's headers, alignment, number style, freeze panes and filter are set. Connection or query
' failures end early with a message. Most formatting steps are wrapped so that a failure in one
' step does not stop the rest. The progress window opened at the start is closed by EndProgressBar
' on the early exits and by processThread.Close when the method runs to the end.
Imports Microsoft.Office.Core
Imports System.Data.OleDb
Imports WINCER_Tab
Imports Microsoft.Office.Interop
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports WINCER_PF
Imports Mixpanel

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    Private Sub Debtors_OpeningBalanceAndCashlnOutFlow()
        Dim QT As Microsoft.Office.Interop.Excel.QueryTable
        Dim comConnection As Object = Nothing
        Dim oRcdSet As Object = Nothing
        Dim iSheetIndex As Integer
        WINCER_PF.processThread.Show("Loading Debtors OB and Cash In&Out Flow Results...Please Wait")
        Try
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the running process.
                If IntPtr.Size = 4 Then
                    comConnection = CreateObject("ADODB.Connection")
                    comConnection.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    comConnection = CreateObject("ADODB.Connection")
                    comConnection.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Screen updating is turned back on before leaving, so Excel is not left frozen
                ' after the early exit.
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            iSheetIndex = 1
            Try
                oRcdSet = CreateObject("ADODB.Recordset")
                ' Both connection and recordset are ADODB objects; the client-side cursor fetches
                ' the full result to the client before Excel reads it.
                oRcdSet.CursorLocation = 3 'adUseClient
                ' A ledger is kept only if its parent is 'Sundry Debtors', its opening balance
                ' equals its closing balance, and at least one of its cash flows is zero. For
                ' example, opening 5000, closing 5000 and inflow 0 is listed, while opening 5000,
                ' closing 5000, inflow 2000 and outflow 2000 is not.
                oRcdSet.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$OpeningBalance As [Amount] From ListofAllLedgers Where $Parent = 'Sundry Debtors' And ($OpeningBalance = $_ClosingBalance) And ($_CashInFlow = 0 Or $_CashOutFlow = 0)", comConnection, 1, 3) 'ListofAllLedgers
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The connection opened successfully above, so it is closed before the early exit.
                comConnection.Close()
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DebtorsOBAndCashlnOutFlow"
            Catch ex As Exception
                ' Excel rejects a duplicate sheet name, so a second run gets a suffix from the
                ' current millisecond (0 to 999), e.g. "DebtorsOBAndCashlnOutFlow_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DebtorsOBAndCashlnOutFlow_" & Now.Millisecond
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' Sheets.Add has made the new sheet active, so the query table is anchored at A1 of
            ' that sheet.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRcdSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            With QT
                .FieldNames = True
                .RowNumbers = False
                .FillAdjacentFormulas = False
                .PreserveFormatting = True
                .RefreshOnFileOpen = False
                ' With background query off, Refresh returns only after the rows are written, so
                ' closing the recordset and connection right after it does not cut off the data.
                .BackgroundQuery = False
                .RefreshStyle = Microsoft.Office.Interop.Excel.XlCellInsertionMode.xlInsertDeleteCells
                .SavePassword = False
                .SaveData = True
                .AdjustColumnWidth = True
                .RefreshPeriod = 0
                .PreserveColumnInfo = True
                cDs = New DataSet
                .Refresh()
            End With
            ' The recordset and connection are closed only after the synchronous refresh has
            ' copied the rows.
            oRcdSet.Close()
            comConnection.Close()
            comConnection = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects the contiguous header cells from A1 to the right, so the "$" replace
                ' affects only the field-name row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
                                                                             SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False,
                                                                        SearchFormat:=False,
                                                                           ReplaceFormat:=False)
                ' The headers are then overwritten with fixed names matching the four aliases in
                ' the query, whatever the replace left behind.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Freezing panes with row 2 selected keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Columns A to C (name, parent, primary group) are left-aligned. Column D
                    ' holds the amount, so it is right-aligned and given the Comma style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()

                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter is applied to the region around A1, which puts filter buttons on
                    ' the header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' An empty second row means the query returned no ledgers. In that case the
                    ' whole sheet is cleared and only the "No Records Found" message is left.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' This handler covers the formatting block only; the data already written by the
                ' query table stays on the sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                MessageBox.Show("The result sheet could not be fully formatted.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        Catch ex As Exception
            ' State 1 means the recordset is open, so Close is called only when there is something
            ' to close.
            If oRcdSet IsNot Nothing AndAlso oRcdSet.State = 1 Then oRcdSet.Close()
            If comConnection IsNot Nothing Then comConnection.Close()
            EndProgressBar()
            MessageBox.Show("The results could not be loaded. Please try again.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Reached after a normal run and after the outer handler, but not after the early exits,
        ' which rely on EndProgressBar.
        WINCER_PF.processThread.Close()
    End Sub


End Class
