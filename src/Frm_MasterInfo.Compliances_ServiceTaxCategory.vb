' Pulls the service tax category master list from Tally through an ODBC data source and writes it
' to a new Excel worksheet as a query table. A late-bound ADODB connection and client-side
' recordset feed QueryTables.Add, and the connection is closed once Refresh has copied the rows.
' The sheet is then tidied: '$' is stripped from the headers, the sheet is formatted, the header
' row is frozen and filtered, and the shared renaming helpers are run. If the first data row is
' blank, the sheet is cleared and shows "No Records Found". Each exit path calls EndProgressBar.
Imports System.Web.Script.Serialization
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports System.Net.Http
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Sub Compliances_ServiceTaxCategory()
        Try
            Dim strColumns As String = Nothing
            Dim strTable As String = Nothing
            ' Each column name keeps its '$' prefix, which also lands in the header row that the
            ' query table writes; the cleanup after refresh removes it from row 1 only.
            strColumns = "$Name,$AccountingCode,$CategoryCode,$DisplayName,$PenaltyCode"
            strTable = "STCategory"
            STartProgressBar()

            Dim tallyCon As Object = Nothing
            Dim recS As Object = Nothing
            Dim QT As Microsoft.Office.Interop.Excel.QueryTable
            Dim connStep As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and ODBC drivers
                ' must match the process bitness, so each case opens its own DSN. With any other
                ' size neither branch runs, tallyCon stays Nothing, and the recordset open below
                ' fails into its catch.
                If 4 = IntPtr.Size Then
                    tallyCon = CreateObject("ADODB.Connection")
                    tallyCon.Open("DSN=TallyODBC_9000;")
                ElseIf 8 = IntPtr.Size Then
                    tallyCon = CreateObject("ADODB.Connection")
                    tallyCon.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            connStep = 1
            Try
                recS = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient; in the Open call, 1 and 3 are adOpenKeyset and
                ' adLockOptimistic. The client-side recordset is what QueryTables.Add later takes
                ' as its Connection.
                recS.CursorLocation = 3
                recS.Open("Select " & strColumns & " from  " & strTable & " ", tallyCon, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' Failures here, such as the query being rejected, get the same message as a
                ' failed connect, after the already open connection is closed.
                If tallyCon IsNot Nothing Then tallyCon.Close()
                tallyCon = Nothing
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception
            End Try
            GFName = "ServiceTaxCategory"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()


            ' Sheet names must be unique within a workbook. If "Mst_ServiceTaxCategory" already
            ' exists, the rename throws and the fallback appends the current millisecond, for
            ' example "Mst_ServiceTaxCategory_347". CurrentSheetName records whichever name was
            ' applied.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ServiceTaxCategory"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ServiceTaxCategory" & "_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception
            End Try

            ' The query table is anchored at A1 of the newly added active sheet. Refresh reads
            ' through tallyCon, so the connection can only be closed after it.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New System.Data.DataSet
            QT.Refresh()
            tallyCon.Close()
            tallyCon = Nothing
            Try
                ' Prompts stay off for the whole cleanup and are turned back on at its end or in
                ' its catch.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' The range runs from A1 rightward to the last contiguous non-blank header cell,
                ' so the '$' replace changes headers such as "$Name" into "Name" without touching
                ' any data row.
                Dim RgE = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight))
                RgE.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart,
           SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                ' FreezePanes splits above the selected row, so selecting row 2 keeps the header
                ' row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter toggles, so on this new sheet it adds filter buttons to the
                    ' header row.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception
                End Try

                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception
                End Try

                Try
                    ' Blank cells in all five data columns of row 2 mean the refresh returned
                    ' headers but no records. In that case the entire sheet grid is cleared and
                    ' replaced by a single message in A1.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            ' When the inner catch has already run, this is a second call to EndProgressBar.
            EndProgressBar()
        Catch ex As Exception
            ' Any other error is swallowed here after stopping the progress bar, so the caller
            ' gets no exception.
            EndProgressBar()
        End Try
    End Sub


End Class
