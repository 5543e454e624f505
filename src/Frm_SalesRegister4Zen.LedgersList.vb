' Pulls the name, parent and primary group of every ledger from an ODBC data source into a new
' Excel worksheet and formats it as a filterable table. The work runs in a fixed order. It opens
' an ADODB connection, then a recordset on the ledger collection. It binds that recordset to a
' QueryTable on a freshly added sheet and refreshes it. Only then does it close the recordset and
' connection and format the sheet. The sheet's name is kept in LedgersListName and its used row
' count in the RCnt field, for other members of the class to use.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports System.Drawing
Imports System.Management
Imports System.Reflection
Imports System.Net.NetworkInformation
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.Odbc
Imports System.Data
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net.Mail
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Word
Imports WINCER_GRID
Imports WINCER_PF
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports System.Web.Script.Serialization
Imports System.Web
Imports System.Web.UI
Imports System.Text.Encoding
Imports System.IO.Compression
Imports Newtonsoft.Json
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Http
Imports Mixpanel
Imports WINCER_Tab.CustomTabControl
Imports HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign
Imports VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign

Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

    Private Sub LedgersList()
        Try
            Dim mobjCn As Object

            Dim mob As Object

            Dim collectionname As String = Nothing
            ' Each source field is aliased with "as [...]" so the imported columns get readable
            ' headers; the headers are replaced with fixed text further down anyway.
            Dim ExportFields As String = "$Name as [Name], $Parent as [Parent],$_PrimaryGroup as [Primary Group]"
            collectionname = "ListofAllLedgers"
            ' Creating a Connection with ODBC
            Dim Qt As Excel.QueryTable
            mobjCn = Nothing
            mob = Nothing
            Dim RCnt As Integer
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN chosen
                ' matches the driver bitness the process can load.
                If IntPtr.Size = 4 Then


                    mobjCn = CreateObject("ADODB.Connection")

                    mobjCn.Open("DSN=TallyODBC_9000;")


                ElseIf IntPtr.Size = 8 Then
                    mobjCn = CreateObject("ADODB.Connection")

                    mobjCn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Rethrowing hands connection failures to the outermost handler, which stops the
                ' progress bar and shows the message instead of continuing with no data.
                Throw
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            RCnt = 1
            Try
                mob = CreateObject("ADODB.Recordset")
                ' The value 3 is the ADO client-side cursor; the Open arguments 1 and 3 request a
                ' keyset cursor with optimistic locking.
                mob.CursorLocation = 3

                mob.Open("Select " & ExportFields & " From  " & collectionname & " ", mobjCn, 1, 3)

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                Throw
            End Try
            Try
                HttpReplace()
            Catch ex As Exception

            End Try
            ' The new sheet becomes the active sheet, and every later ActiveSheet reference
            ' depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(Missing.Value, Missing.Value, Missing.Value, Missing.Value)
            Try
                ' Renaming throws if a sheet with this name already exists in the workbook.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers"
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                ' The fallback suffixes the current millisecond (0 to 999), giving for example
                ' All_ListofLedgers_457 on a repeat run.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "All_ListofLedgers" & "_" & Now.Millisecond
                LedgersListName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                Delimiters()
            Catch ex As Exception

            End Try

            ' Create a QueryTable for a Sheet
            Try
            ' The QueryTable reads from the open recordset and writes its rows starting at A1 of
            ' the sheet located by the active sheet's index.
            Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(mob, Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            cDs = New DataSet
            ' Refresh the QueryTable
            Qt.Refresh()
            Finally
                ' Refresh has already copied the rows into the sheet, so the recordset and
                ' connection can be closed here, and the Finally block closes them even when the
                ' refresh throws.
                mob.Close()
                mobjCn.Close()
                mobjCn = Nothing
            End Try


            ' Autofit the Column
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select

                ' Selects from A1 rightward to the last contiguous filled cell, which covers the
                ' imported header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                Try
                    ' Only for this Office version string are "$" characters stripped from the
                    ' selected header cells.
                    If msoffice = "Excel.Application.14" Then
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Primary_Group"

                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Selecting row 2 before setting FreezePanes freezes everything above it, which
                ' keeps the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Try

                    Globals.ThisAddIn.Application("A1").Select()

                    Globals.ThisAddIn.Application.Selection.AutoFilter()

                Catch ex As Exception

                End Try


                Try

                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' Empty cells in row 2, columns A to E, mean the query returned no data rows.
                    ' In that case the whole sheet is cleared and replaced with a single notice.
                    ' Because And does not short-circuit, all five cells are always read.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                    End If
                Catch ex As Exception

                End Try


                ' The count includes the header row: 250 ledgers give 251, and the "No Records
                ' Found" sheet gives 1.
                Me.RCnt = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception

            End Try

        Catch ex As Exception
            ' Any error that reaches this handler, including the rethrown connection and query
            ' errors, ends the progress bar and is reported in a message box.
            EndProgressBar()
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
