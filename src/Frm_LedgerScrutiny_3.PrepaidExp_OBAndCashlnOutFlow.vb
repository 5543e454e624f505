' Reads the opening balance of the ledger named Prepaid Expenses from Tally through an ODBC data
' source and writes it to a new Excel worksheet. It opens an ADODB connection whose DSN depends on
' process bitness, then runs a query that keeps only rows whose opening balance equals the closing
' balance and whose cash inflow or cash outflow is zero. The recordset is bound to an Excel
' QueryTable at A1 and refreshed onto the sheet. The header row is then rewritten, the sheet is
' formatted and filtered, and everything is replaced by a message when no data row exists. A wait
' window is shown at the start, and a failure to connect or query shows a message and leaves
' early.
Imports System.Net.Http
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports WINCER_GRD.VB.Controls
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports T_CAAT.GlobalVariable1
Imports System.Windows.Forms.DataVisualization.Charting
Imports iTextSharp.text.pdf
Imports iTextSharp.text
Imports iTextSharp.text.html
Imports iTextSharp.text.html.simpleparser
Imports System.Management
Imports Microsoft.Office.Tools.Excel
Imports WINCER_PF.processThread
Imports System.Xml.XPath
Imports T_CAAT.ConstantsDeclaration
Imports System.Globalization.CultureInfo
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Tab
Imports System.Net.WebRequestMethods
Imports System.Security.Cryptography

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reports the Prepaid Expenses ledger when its balance did not move and one of its cash flows
    ''' is zero, on a sheet it adds to the active workbook.
    ''' </summary>
    Private Sub PrepaidExp_OBAndCashlnOutFlow()
        Try
            Call WINCER_PF.processThread.Show("Loading Prepaid Expenses OB and Cash In&Out Flow Results...Please Wait")
            Dim dcc As Microsoft.Office.Interop.Excel.QueryTable
            Dim gg As Object = Nothing
            Dim rs As Object = Nothing
            Dim gds As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the ODBC driver that the process can load.
                If IntPtr.Size = 4 Then
                    gg = CreateObject("ADODB.Connection")
                    gg.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    gg = CreateObject("ADODB.Connection")
                    gg.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' A failure to open the DSN is taken to mean Tally is not running, so the progress
                ' bar is ended and screen updating restored before leaving.
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Any exception from HttpReplace is swallowed, so its outcome never stops the
                ' import.
                Call HttpReplace()
            Catch ex As Exception

            End Try
            gds = 1
            Try
                rs = CreateObject("ADODB.Recordset")
                ' Value 3 is adUseClient, a client-side cursor; the Open arguments 1 and 3 are
                ' adOpenKeyset and adLockOptimistic.
                rs.CursorLocation = 3
                ' The Tally field names carry a $ prefix and are aliased to plain column names;
                ' rows pass only when opening equals closing balance and inflow or outflow is
                ' zero.
                rs.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$OpeningBalance As [Amount] From ListofAllLedgers Where $Name = 'Prepaid Expenses' And ($OpeningBalance = $_ClosingBalance) And ($_CashInFlow = 0 Or $_CashOutFlow = 0)", gg, 1, 3)
                Try
                    Call HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Call GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                Call HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference points
            ' at it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "PrepaidOBAndCashlnOutFlow"
            Catch ex As Exception
                ' Renaming fails when a sheet with that name already exists, so the current
                ' millisecond (0 to 999) is appended, for example PrepaidOBAndCashlnOutFlow_347.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "PrepaidOBAndCashlnOutFlow_" & Now.Millisecond
            End Try
            Try
                Call Delimiters()
            Catch ex As Exception
            End Try
            ' The open recordset serves as the QueryTable connection, with output starting at A1
            ' of the new sheet.
            dcc = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh copies the recordset onto the sheet, so the connection is closed only after
            ' this call.
            dcc.Refresh()
            gg.Close()
            gg = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Extends the selection from A1 to the last filled cell on its right, covering the
                ' whole header row written by the QueryTable.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                    .Select()
                End With
                With Globals.ThisAddIn.Application.Selection
                    ' Strips any $ left in the header cells; the next four lines then set the four
                    ' header names explicitly.
                    .Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With

                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
                    ' Columns A to C hold text and are left-aligned; column D holds the amount and
                    ' is right-aligned with the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select
                    With Globals.ThisAddIn.Application.Selection
                        .Style = "Comma"
                    End With
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 applies to the contiguous region around it, which is the
                    ' header plus the data rows.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try
                Try
                    Call HormoniseColName()
                    Call HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' If the first five cells of row 2 are all empty, the query returned no rows,
                    ' so the sheet is cleared and only the message is left.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 is the full extent of an Excel sheet, so this clears every
                        ' cell, the header included.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' An error during formatting ends the progress bar and turns alerts back on; any
                ' data already written stays on the sheet.
                Call GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            Call GlobalVariable1.EndProgressBar()
        End Try
        ' Closes the wait window opened at the start; it runs after normal completion or a caught
        ' error, but not after either Exit Sub above.
        WINCER_PF.processThread.Close()
    End Sub

End Class
