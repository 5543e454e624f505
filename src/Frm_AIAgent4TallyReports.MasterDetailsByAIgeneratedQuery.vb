' Runs the query text held in Txt_ResponseText against an ODBC data source and writes the result
' to a new, formatted worksheet in the active Excel workbook. The ADO connection and recordset are
' created late-bound, and an Excel QueryTable is bound to the open recordset. Both are closed only
' after the QueryTable refresh has read the rows. Cleanup helpers are wrapped in empty Try blocks
' so their failures never stop the report. If the connection or the query fails, the method ends
' the progress bar, turns screen updating back on, shows a message and exits before any sheet is
' added.
Imports System.Net.Http
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.ApplicationServices
Imports Newtonsoft.Json
Imports Mixpanel
Imports Process = System.Diagnostics.Process
Imports System.Net.Mail
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_AIAgent4TallyReports
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes its input only from the trimmed text box and returns nothing; it reports every outcome
    ''' through the worksheet it creates or through a message box.
    ''' </summary>
    Private Sub MasterDetailsByAIgeneratedQuery()
        Dim strQuery As String = Nothing
        strQuery = Trim(Txt_ResponseText.Text)
        Dim cnTally As Object = Nothing
        Dim rsTally As Object = Nothing
        Try
            Dim QT As Microsoft.Office.Interop.Excel.QueryTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the bitness of the ODBC driver the process can load.
                If IntPtr.Size = 4 Then
                    cnTally = CreateObject("ADODB.Connection")
                    cnTally.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    cnTally = CreateObject("ADODB.Connection")
                    cnTally.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Screen updating is turned back on before exiting so that Excel is not left
                ' frozen after a failed connection.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                End With
                Exit Sub
            End Try
            Try
                ' HttpReplace is called at three points, and any exception it raises is ignored.
                HttpReplace()
            Catch ex As Exception

            End Try
            Dim RecState As Integer = 1
            Try
                rsTally = CreateObject("ADODB.Recordset")
                ' A client-side cursor is opened with arguments 1 and 3, which are keyset and
                ' optimistic locking in ADO terms.
                rsTally.CursorLocation = 3 'Constants.adUseClient
                rsTally.Open(If(strQuery, ""), cnTally, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' A failed query gets the same message as a missing connection, and the connection
                ' is closed first so it is not left open.
                cnTally.Close()
                cnTally = Nothing
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                With Globals.ThisAddIn.Application
                    .ScreenUpdating = True
                End With
                Exit Sub
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "AIGeneratedReport"
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Dim ACTVS As String = ListOfSheetNames("AIGeneratedReport")
                Globals.ThisAddIn.Application.ActiveSheet.Name = ACTVS
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "AIGeneratedReport_" & Now.Millisecond()
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable writes from A1 of the new sheet and reads the live recordset during
            ' Refresh, so the recordset and connection can only be closed after Refresh.
            QT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rsTally, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet

            QT.Refresh()
            rsTally.Close()
            rsTally = Nothing
            cnTally.Close()
            cnTally = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                ' Selects A1 through the last header cell before the first blank one and removes
                ' every "$" and "_" in those cells. For example, "$Closing_Balance" becomes
                ' "ClosingBalance".
                Globals.ThisAddIn.Application.Cells(1, 1).select
                With Globals.ThisAddIn.Application.ActiveSheet
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                End With
                With Globals.ThisAddIn.Application.Selection
                    .Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    .Replace(What:="_", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                ' Selecting row 2 before setting FreezePanes keeps row 1 (the header) frozen while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment =
                    Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment =
                    Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.Font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()

                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).select
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select
                    ' AutoFilter is applied to the region around A1; if it fails, for example on
                    ' an empty sheet, the error is ignored.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try
                Try
                    Frm_NaturalLanguage2TallyReport.HormonisingColumnNames()
                Catch ex As Exception

                End Try
                Try
                    ' The result counts as empty when cells A2 to E2 are all blank. In that case
                    ' the whole sheet is cleared and "No Records Found" is written to A1, so a row
                    ' with values only beyond column E is also cleared.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' The formatting catch also restores DisplayAlerts, because the reset at the end
                ' of the Try block is skipped when an earlier step throws.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' State 1 is the ADO open state, so only objects still open are closed before the
            ' error text is shown.
            If rsTally IsNot Nothing AndAlso rsTally.State = 1 Then rsTally.Close()
            If cnTally IsNot Nothing AndAlso cnTally.State = 1 Then cnTally.Close()
            EndProgressBar()
            MessageBox.Show("The report could not be created. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
