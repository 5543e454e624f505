' Reads each ledger's name, parent and primary group from an ODBC data source and writes them to a
' new worksheet in the active workbook. ListOfLedgers opens an ADO connection and then a
' client-side recordset. It binds the recordset to an Excel QueryTable at A1 and refreshes it,
' then relabels and formats the header row. Along the way it sets the shared fields GFName,
' Deleted_ShtName1 and LedgersCnt. If the connection or the query fails, it ends the progress bar,
' shows a message and turns screen updating back on before returning.
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports System.Management
Imports Microsoft.Office.Interop
Imports System.Deployment.Application
Imports System.Net.Http
Imports WINCER_PF
Imports Wincer_JSON
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Net.Http.Headers
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The outer Try catches anything the inner handlers miss; its Catch closes the connection if
    ''' one was opened and reports the error text.
    ''' </summary>
    Private Sub ListOfLedgers()
        ' Declared outside the outer Try so that the final Catch can still reach and close it.
        Dim varConn As Object = Nothing
        Try
            Dim Cnt As Integer
            Dim StkCommoditiesQT As Excel.QueryTable
            Dim varRS As Object = Nothing

            'Connect to Tally; if not found show a message
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' follows the bitness of the running host process.
                If IntPtr.Size = 4 Then
                    'Code for 32 bit OS
                    varConn = CreateObject("ADODB.Connection")
                    varConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    'Code for 64 bit OS
                    varConn = CreateObject("ADODB.Connection")
                    varConn.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' Any failure to open is reported as the source not being open; screen updating is
                ' turned back on before leaving so Excel does not stay frozen.
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                ' Errors from HttpReplace are swallowed so they cannot stop the export; it is
                ' called again once the query has opened.
                HttpReplace()
            Catch ex As Exception

            End Try


            Cnt = 1
            Try
                'Open Recordset
                varRS = CreateObject("ADODB.Recordset")

                varRS.CursorLocation = 3 '3 = adoUseClient. Note adoUseClient = 3 and adoUseServer = 2

                ' Open arguments 1 and 3 are adOpenKeyset and adLockOptimistic; together with the
                ' client cursor, the whole result set is fetched into memory.
                varRS.Open("Select $Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group] From  ListofAllLedgers", varConn, 1, 3)
            Catch ex As Exception
                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection is closed here because Exit Sub skips the later cleanup.
                varConn.Close()
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            GFName = "List of Ledgers"

            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference points
            ' to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers"
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' Renaming fails if a sheet called ListofLedgers already exists; the fallback adds
                ' the current millisecond (0–999), e.g. ListofLedgers_427, and Deleted_ShtName1
                ' keeps whichever name was actually used.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "ListofLedgers" & "_" & Now.Millisecond
                Deleted_ShtName1 = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' Build ActiveX Data Object (ADO) QueryTable, based on the recordset
            StkCommoditiesQT = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=varRS, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            '************* CAAT Changes Start
            cDs = New DataSet
            '************* CAAT Changes End

            StkCommoditiesQT.Refresh()
            'Cleanup objects created
            varConn.Close()
            ' Refresh has already copied the rows to the sheet, so the connection is closed and
            ' cleared; clearing it also keeps the outer Catch from closing it a second time.
            varConn = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects from A1 rightward to the last filled cell of row 1, so only the header
                ' row is searched for $.
                With Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))
                    .Select()
                End With
                With Globals.ThisAddIn.Application.Selection
                    ' xlPart removes every $ inside a cell, not only cells that are exactly $.
                    .Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                End With
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary Group"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                ' Selecting row 2 before FreezePanes keeps row 1 visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                'If no records found Start

                Try
                    ' Empty cells in row 2, columns A–E, mean the query returned no data rows; the
                    ' sheet is then cleared and replaced with a message, which leaves a used range
                    ' of one row.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception

                End Try
                'If no records found End
                LedgersCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                ' LedgersCnt above counts used rows including the header, so 250 ledgers give 251.
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try

        Catch ex As Exception
            Try
                ' The close has its own Try so that a failed close still lets the message below
                ' appear.
                If varConn IsNot Nothing Then varConn.Close()
            Catch
            End Try
            EndProgressBar()
            MessageBox.Show("Unable to create the list of ledgers: " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

    End Sub

End Class
