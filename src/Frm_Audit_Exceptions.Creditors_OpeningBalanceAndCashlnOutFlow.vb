' Builds a worksheet listing creditor ledgers whose opening balance equals their closing balance,
' whose cash inflow or outflow is zero, and whose closing balance is nonzero. It opens an ADODB
' connection through an ODBC DSN chosen by process bitness and runs the ledger query into a
' recordset. It then adds a sheet, binds an Excel QueryTable to that recordset at A1, and
' refreshes it to pull the rows. After that it replaces the headers, formats the columns and
' applies a filter, or swaps everything for a "No Records Found" note when no data row came back.
' Every exit path that fails ends the progress display and shows a message box.
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Data.Odbc
Imports System.Data
Imports System.Runtime.CompilerServices
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft
Imports WINCER_PF
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

#Region "PROCEDURES"

    Private Sub Creditors_OpeningBalanceAndCashlnOutFlow()
        Dim Result_Qry_Tbl As Microsoft.Office.Interop.Excel.QueryTable
        Dim CompanyDB As Object
        Try
            processThread.Show("Loading Creditors OB and Cash In&Out Flow Results...Please Wait")
            Dim Rst As Object
            Dim CommandType As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and each branch
                ' opens the DSN whose suffix matches that bitness.
                If IntPtr.Size = 4 Then
                    CompanyDB = CreateObject("ADODB.Connection")
                    CompanyDB.Open("DSN=TallyODBC_9000;")
                Else
                    If IntPtr.Size = 8 Then
                        CompanyDB = CreateObject("ADODB.Connection")
                        CompanyDB.Open("DSN=TallyODBC64_9000;")
                    End If
                End If
            Catch ex As Exception
                ' A failure to open is reported as the source not being open, and the method
                ' leaves before any sheet is created, with screen updating restored.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True 'For Show Worksheet Data's
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            CommandType = 1
            Try
                Rst = CreateObject("ADODB.Recordset")
                ' CursorLocation 3 is adUseClient. The Open arguments 1 and 3 are adOpenKeyset and
                ' adLockOptimistic.
                Rst.CursorLocation = 3
                ' A ledger with opening 500, closing 500 and cash inflow 0 is selected. One with
                ' closing 0 is excluded even when its opening balance is also 0.
                Rst.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$OpeningBalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup Contains 'Creditors' And ($OpeningBalance = $_ClosingBalance) And ($_CashInFlow = 0 Or $_CashOutFlow = 0) And $_ClosingBalance <> 0", CompanyDB, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                EndProgressBar()
                ' Here the connection is already open, so it is closed before leaving, unlike the
                ' earlier failure where no open connection existed.
                CompanyDB.Close()
                CompanyDB = Nothing
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True 'For Show Worksheet Data's
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming to a name already used in the workbook throws, so the fallback appends
                ' Now.Millisecond (0 to 999), giving a name like
                ' "LL_CreditorsOBCashlnOutFlow_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CreditorsOBCashlnOutFlow"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_CreditorsOBCashlnOutFlow_" & Now.Millisecond
            End Try
            Try
                Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable reads from the open recordset and writes into the newly added active
            ' sheet at A1.
            Result_Qry_Tbl = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            Result_Qry_Tbl.Refresh()
            ' The connection is closed only after Refresh, because the QueryTable reads the
            ' recordset through it during the refresh.
            CompanyDB.Close()
            CompanyDB = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                ' Strips "$" from the header row, from A1 to the last contiguous filled cell,
                ' before the four headers are written over it explicitly.
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, which
                ' keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Columns A to C (name, parent, group) are left aligned. Column D (amount) is
                    ' right aligned and given the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    '*** Alignment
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
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try
                Try
                    ' With no matching ledgers, row 2 is empty in columns A to E. The whole grid,
                    ' A1:XFD1048576 in the current sheet format, is then cleared and replaced by a
                    ' single message cell.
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
                ' A formatting failure only ends the progress display and re-enables alerts. The
                ' sheet already holds its loaded data.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            EndProgressBar()
            ' State 1 is adStateOpen, so the close runs only when an unexpected error occurs while
            ' the connection is still open.
            If CompanyDB IsNot Nothing AndAlso CompanyDB.State = 1 Then CompanyDB.Close()
            CompanyDB = Nothing
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This is reached after normal completion and after the outer catch, but not after the two
        ' early Exit Sub paths.
        processThread.Close()
    End Sub
#End Region

End Class
