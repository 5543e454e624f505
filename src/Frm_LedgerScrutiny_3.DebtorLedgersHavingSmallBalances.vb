' Builds an Excel worksheet of ledgers in the 'Sundry Debtors' primary group whose closing balance
' lies strictly between -1000 and -1, read over ODBC through late-bound ADO objects. The steps run
' in a fixed order: show the progress window, open the connection, open a client-side recordset,
' add and name a new sheet, bind the recordset to a QueryTable at A1 and refresh it, then close
' both ADO objects before any formatting. Formatting fixes the header names, freezes the first
' row, aligns columns, gives the amounts a Comma style, adds an AutoFilter and swaps an empty
' result for a notice. Connection and query failures return early; later failures reach the outer
' handler.
Imports System.Reflection
Imports System.Data.OleDb
Imports System.Web.Script.Serialization
Imports System.Management
Imports OfficeOpenXml
Imports OfficeOpenXml.Style
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports WINCER_PF


Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    'debtors having small balances
    Private Sub DebtorLedgersHavingSmallBalances()
        Try
            processThread.Show("Loading Debtor Ledgers having Small balances Results...Please Wait")

            Dim tbl As Excel.QueryTable
            Dim cn As Object = Nothing
            Dim rs As Object = Nothing

            Dim ret As Integer

            '============================================================================
            '                      Tally Conn
            '============================================================================

            Try
                ' The DSN is chosen by process bitness: a 4-byte pointer means a 32-bit process,
                ' which needs the 32-bit data source, and an 8-byte pointer picks the 64-bit one.
                If IntPtr.Size = 4 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cn = CreateObject("ADODB.Connection")
                    cn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Returning here happens before any sheet is added, so a failed connection leaves
                ' the workbook untouched, and screen updating is switched back on for the user.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            ' Failures of HttpReplace are swallowed at every call site, so its outcome never stops
            ' the report.
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            ret = 1

            Try
                rs = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, giving a client-side cursor; the Open arguments 1 and 3 are
                ' adOpenKeyset and adLockOptimistic.
                rs.CursorLocation = 3
                ' Both bounds are exclusive: a balance of -500 is listed, while -1, -1000 and 0
                ' are not.
                rs.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [Primary Group],$_ClosingBalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup = 'Sundry Debtors' And ($_ClosingBalance > -1000 And $_ClosingBalance < -1)", cn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' The already-open connection is closed before the early return so it is not left
                ' open after a failed query.
                EndProgressBar()
                cn.Close()
                cn = Nothing
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try

            'Module for adding worksheet
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            ' Sheet names must be unique in a workbook, so if the rename throws, the current
            ' millisecond (0 to 999) is appended, for example DebtorsHavingSmallBals_437.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DebtorsHavingSmallBals"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "DebtorsHavingSmallBals_" & Now.Millisecond
            End Try
            '============================================================================
            '                          Worksheet_start
            '============================================================================
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            Try
                ' The recordset becomes the QueryTable's source with A1 as its top-left cell, and
                ' Refresh pulls the rows onto the sheet.
                tbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))


                cDs = New DataSet()

                tbl.Refresh()
            Finally
                rs.Close()
                cn.Close()
                cn = Nothing
            End Try
            '============================================================================
            '                         Worksheet_start
            '============================================================================
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

                ' Selects from A1 rightward to the last contiguous header cell and strips "$" from
                ' those header texts.
                Globals.ThisAddIn.Application.Cells(1, 1).select
                Dim start As Object = Globals.ThisAddIn.Application.ActiveSheet
                Dim end1 As Object
                end1 = Globals.ThisAddIn.Application.Selection
                start.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select

                Globals.ThisAddIn.Application.Selection.Replace("$", "")


                ' The four header names follow the column order of the SELECT, so changing that
                ' query order means changing these cells too.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before setting FreezePanes keeps row 1, the headers, fixed while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                Globals.ThisAddIn.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Columns A to C hold text and are left-aligned; column D holds the amounts
                    ' and gets right alignment with the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception
                End Try

                Try
                    ' The AutoFilter is applied over the whole sheet range so that it picks up the
                    ' header row and every data row.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' Blank cells in row 2, columns 1 to 5, mean the query returned no rows, so
                    ' the sheet is cleared and a single notice written in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' Any error not handled above ends the progress bar and shows the exception text;
            ' execution then still reaches the close of the progress window.
            EndProgressBar()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The early Exit Sub paths return before this line and end the progress display through
        ' EndProgressBar instead.
        processThread.Close()
    End Sub

End Class
