' Pulls the ledger named 'Capital Work in Progress' from an ODBC data source, but only when its
' closing balance is non-zero, and writes it to a new, formatted worksheet in the active Excel
' workbook. An ADODB connection and a client-side recordset feed an Excel QueryTable that copies
' the rows onto the sheet. The sheet's headers, alignment, number format, frozen header row and
' filter are then set. If no data row arrives, the sheet shows a single "No Records Found"
' message. The progress window shown at the start is closed at the end, or through EndProgressBar
' on an early exit.
Imports WINCER_GRD.Grd
Imports WINCER_PF
Imports System.Data.SqlClient
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Array
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms
Imports System.Management
Imports Microsoft.Office.Interop

Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The early exits below skip processThread.Close and call EndProgressBar instead, so each
    ''' failure path ends the progress display itself.
    ''' </summary>
    Private Sub BalanceInCWIP()
        Dim QueryTable As Excel.QueryTable
        Dim oDB
        Try
            processThread.Show("Loading Balance In Capital Work In Progress Results...Please Wait")
            Try
                ' The DSN must match the process bitness: a 4-byte pointer means a 32-bit process
                ' uses the plain DSN, and an 8-byte pointer selects the 64-bit DSN.
                If IntPtr.Size = 4 Then
                    oDB = CreateObject("ADODB.Connection")
                    oDB.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    oDB = CreateObject("ADODB.Connection")
                    oDB.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the DSN is reported as the source not being open, and screen
                ' updating is restored before leaving.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                ' Exceptions from HttpReplace are swallowed here and at each later call, so they
                ' never stop the load.
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim sql = 1
            Dim rs
            Try
                rs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient. In the Open call, 1 is adOpenKeyset and 3 is
                ' adLockOptimistic, so the rows are fetched to the client.
                rs.CursorLocation = 3
                ' The ledger is matched by its exact name, and the non-zero filter means a ledger
                ' with a zero balance returns no rows.
                rs.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [PrimaryGroup],$_ClosingBalance As [ClosingBalance] From Ledger Where $Name = 'Capital Work in Progress' And $_ClosingBalance <> 0", oDB, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection opened above is closed here because this path exits before the
                ' normal close after the refresh.
                If oDB IsNot Nothing Then oDB.Close()
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, and every later step addresses it through
            ' ActiveSheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TransInCapitalWIP"
            Catch ex As Exception
                ' Renaming fails if the workbook already has a sheet with this name, so the
                ' current millisecond (0 to 999) is appended, giving for example
                ' "LL_TransInCapitalWIP_437".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_TransInCapitalWIP_" & Now.Millisecond
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' The QueryTable is bound directly to the open recordset and writes its field names
            ' and rows starting at A1.
            QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            QueryTable.Refresh()
            ' The connection is closed only after Refresh has copied the rows onto the sheet.
            oDB.Close()
            oDB = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                ' Any "$" in the header cells from A1 to the last contiguous header is removed,
                ' and the headers are then overwritten with fixed names, with ClosingBalance shown
                ' as "Amount".
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                    ReplaceFormat:=False)
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Amount"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                ' Selecting row 2 before setting FreezePanes freezes row 1, so the header stays
                ' visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter


                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Columns A to C hold text and are left-aligned, while column D holds the
                    ' balance and is right-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    'Amount

                    Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").EntireColumn.Select()
                    ' "Comma" is Excel's built-in number style with thousands separators.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception

                End Try

                Try

                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 adds filter drop-downs to the header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()

                Catch ex As Exception

                End Try

                Try
                    ' An empty row 2 in columns A to E means the query returned no ledger row.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        ' The whole grid is cleared, headers included, so only the message remains
                        ' in A1.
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
                ' A formatting failure ends the progress display and turns alerts back on, but the
                ' rows already written stay on the sheet.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True

            End Try

        Catch ex As Exception
            ' This catches failures outside the inner handlers, such as adding or refreshing the
            ' QueryTable, and shows the exception text.
            EndProgressBar()
            If oDB IsNot Nothing Then oDB.Close()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Reached after success or after the outer catch, but not after the early Exit Sub paths.
        processThread.Close()
    End Sub

End Class
