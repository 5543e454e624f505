' Lists Tally ledgers whose primary group is Fixed Assets and whose closing balance is below 5000,
' and writes them to a new formatted Excel worksheet. It opens an ADODB connection through a Tally
' ODBC data source, runs the query into a recordset, and binds that recordset to a QueryTable on a
' freshly added sheet. After the refresh it closes the recordset and connection, then sets
' headers, alignment, number style, freeze panes and an autofilter. An empty result is replaced by
' a single "No Records Found" cell. Shared form members (processThread, cDs, HttpReplace,
' Delimiters, EndProgressBar and the Hormonise helpers) are used along the way.
Imports Microsoft.Office.Interop

Imports System.Data
Imports System.Data.DataTableExtensions


Imports System.Web
Imports System.Math

Imports System.Text.RegularExpressions

Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Resources
Imports WINCER_PF
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

#Region "Reports Preaparation"
    Private Sub FixedAssetsPurchasedLT5000()
        Dim Qt As Excel.QueryTable
        Dim cnn As Object

        Try

            processThread.Show("Loading Fixed Assets Purchases Less Than 5000 Results...Please Wait")

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN opened
                ' matches the bitness of the running process.
                If IntPtr.Size = 4 Then   'Check machine type
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC_9000;") 'Open tally odbc (32 bit)
                ElseIf IntPtr.Size = 8 Then
                    cnn = CreateObject("ADODB.Connection")
                    cnn.Open("DSN=TallyODBC64_9000;")  'Open tally odbc (64 bit)
                End If
            Catch ex As Exception

                EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            ' Failures in HttpReplace are ignored here and at each later call.
            Try
                HttpReplace()
            Catch ex As Exception

            End Try

            Dim fileNumber As Integer = 1
            Dim rows As Object
            Try
                ' CursorLocation 3 is a client-side cursor, so the whole result set is fetched
                ' into the recordset; Open with 1 and 3 asks for a keyset cursor with optimistic
                ' locking.
                rows = CreateObject("ADODB.Recordset")
                rows.CursorLocation = 3

                ' The less-than test is strict: a ledger closing at 4999 is listed, but one
                ' closing at exactly 5000 is not.
                rows.Open("Select $Name As [Name],$Parent As [Parent],$_PrimaryGroup As [Primary Group],$_ClosingBalance As [Amount] From ListofAllLedgers Where $_PrimaryGroup = 'Fixed Assets' And $_ClosingBalance < 5000", cnn, 1, 3)
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception

                EndProgressBar()
                cnn.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try

            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference points
            ' to it.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            ' Excel sheet names must be unique, so a repeat run fails this rename; the
            ' 27-character name plus "_" and a millisecond value of 0 to 999 stays within Excel's
            ' 31-character limit.
            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_FixedAssetsPurcDurYr5000"
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_FixedAssetsPurcDurYr5000_" & Now.Millisecond
            End Try
            Try
                Delimiters()
            Catch ex As Exception

            End Try
            ' The QueryTable takes the open recordset as its source; Refresh writes the field
            ' names into row 1 and the data rows from A2 down.
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rows, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet()
            Qt.Refresh()
            ' Once Refresh has copied the data into cells, the recordset and connection are no
            ' longer needed; cnn is set to Nothing so the outer handler skips closing it again.
            rows.Close()
            cnn.Close
            cnn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selects from A1 to the last contiguous filled cell on the right, which is the
                ' header row written by the refresh.
                Dim lrows As Object = Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight))

                lrows.Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                ' Headers are rewritten explicitly, so "Primary Group" from the query alias
                ' becomes "PrimaryGroup".
                Globals.ThisAddIn.Application.Cells(1, 1).Value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).Value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).Value = "PrimaryGroup"
                Globals.ThisAddIn.Application.Cells(1, 4).Value = "Amount"
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                ' Selecting row 2 before FreezePanes freezes everything above it, keeping the
                ' header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

                ' Freeze panes
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Try
                    ' Columns A to C hold text and are left-aligned; column D holds the amount and
                    ' gets right alignment with the Comma number style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select
                    Globals.ThisAddIn.Application.Selection.EntireColumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D2").Select
                    Globals.ThisAddIn.Application.Selection.EntireColumn.select
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"


                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter applies to the current region around A1, the header plus data
                    ' rows.
                    Globals.ThisAddIn.Application.Selection.AutoFilter
                Catch ex As Exception

                End Try
                Try
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try
                Try
                    ' Empty cells in row 2 mean the query returned no ledgers; in that case the
                    ' entire grid up to XFD1048576 is cleared and only the message remains.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception
                End Try

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                ' Alerts are switched back on here on success and in the handler below on failure.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try


        Catch ex As Exception
            EndProgressBar()
            ' The guard covers failures before cnn was created and after it was released.
            If cnn IsNot Nothing Then cnn.Close()
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' Early exits after a connection or query failure leave through Exit Sub and end the
        ' progress display with EndProgressBar instead of this call.
        processThread.Close()
    End Sub


#End Region
End Class
