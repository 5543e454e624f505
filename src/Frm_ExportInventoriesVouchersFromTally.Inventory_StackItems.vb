' Pulls one stock item's opening and closing figures from Tally through an ODBC data source and
' writes them onto a new worksheet in the active Excel workbook. Inventory_StackItems opens an
' ADODB connection on a DSN chosen by process bitness, queries the StockItem table for
' Selected_StockItem, and hands the recordset to an Excel QueryTable anchored at A1. It then
' replaces the raw field names with readable headers, formats the sheet, and writes "No Records
' Found" when the first data row is empty. Shared state such as CurrentSheetName, GFName and the
' activity-log fields is set along the way, and every exit path ends the progress bar.
Imports PRISAREX_PF
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop.Excel
Imports System.Environment
Imports System.Security.Cryptography
Imports PRISAREX_TAB.CustomTabControl
Imports System.Deployment.Application
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Office.Core
Imports Microsoft.Win32
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole export in one pass. Each early exit shows a message, ends the progress bar
    ''' and restores screen updating before leaving.
    ''' </summary>
    Sub Inventory_StackItems()
        STartProgressBar()
        ' Reset first so that a run failing before its sheet exists does not leave the previous
        ' run's sheet name in place.
        CurrentSheetName = Nothing
        Try
            Dim adoCon As Object = Nothing
            Try
                Dim Strfields As String = Nothing
                Dim Strtables As String = Nothing
                ' The order of these nine fields must match the nine header cells written after
                ' the refresh. The QueryTable writes the names with their $ prefix, which is
                ' stripped and then overwritten.
                Strfields = "$Name,$Parent,$Category,$OpeningBalance,$OpeningRate,$OpeningValue,$_ClosingBalance,$_ClosingRate,$_ClosingValue"
                Strtables = "StockItem"
                processThread.Show("Loading Stock Item List Results...Please Wait")
                Dim adoRs As Object = Nothing
                Dim ADOExcelTempSheet As QueryTable
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN of the
                    ' matching bitness is opened, because an ODBC driver must match the process
                    ' that loads it.
                    If IntPtr.Size = 4 Then
                        adoCon = CreateObject("ADODB.Connection")
                        adoCon.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        adoCon = CreateObject("ADODB.Connection")
                        adoCon.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open the connection is reported as Tally not running or no
                    ' company selected.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ''open the DSN for Tally ODBC Located in ODBC Administrator
                Dim SQLFlag As Integer = 1
                Try
                    adoRs = CreateObject("ADODB.Recordset")
                    ' A client-side cursor fetches the full result into the recordset before the
                    ' QueryTable reads from it.
                    adoRs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Single quotes are doubled so that a name with an apostrophe stays inside the
                    ' string literal. For example, Men's Shirt becomes 'Men''s Shirt'.
                    adoRs.Open("Select " & Strfields & " from " & " " & Strtables & "" & " Where $Name = '" & Replace(Selected_StockItem, "'", "''") & "'", adoCon, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    ' The connection is already open at this point, so it is closed before
                    ' exiting.
                    adoCon.Close()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ''open the recordset
                GFName = "Stock Item List"
                Try
                    ' On a rerun the company lookup and activity-log recording are skipped
                    ' entirely.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ' The activity-log fields are captured before the new sheet is added, so
                        ' they describe the workbook and sheet the user started from. Each read is
                        ' wrapped in its own Try because there may be no active workbook or sheet.
                        ALgReActualFuncName = "Stock Item List"
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                        Catch ex As Exception
                        End Try
                        Try
                            ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        Catch ex As Exception
                        End Try
                        ALgReintFld = ("Inventory" & "-" & "Transactions")
                        TCAAT_AddTo_Table(SQLFlag)
                    End If
                Catch ex As Exception

                End Try

                ' The added sheet becomes the active sheet, and every later ActiveSheet reference
                ' targets it.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StockItem"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    ' Excel rejects a sheet name already used in the workbook, so the current
                    ' millisecond is appended, giving a name like StockItem_437.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "StockItem" & "_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                ' The QueryTable is bound to the open recordset. Refresh copies its rows onto the
                ' sheet from A1, with the field names as the first row.
                ADOExcelTempSheet = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                ADOExcelTempSheet.Refresh()
                ' The connection is closed only after Refresh, because the QueryTable reads
                ' through the recordset that depends on it.
                adoCon.Close()
                adoCon = Nothing

                Try
                    ' Alerts are switched off so Excel shows no prompts during the edits below.
                    ' They are switched back on at the end of this block or in its Catch.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    ' Removes the $ prefixes across the contiguous header row, starting at A1.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Category"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Opening Rate"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Opening Value"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Closing Rate"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Closing Value"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it, so
                    ' the header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        ' Columns D to F, the opening figures, are right-aligned. Columns D to H
                        ' then get the Comma number style.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:F2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("D:H").EntireColumn.Select()

                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception
                        End Try

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter applied from A1 covers the contiguous header row.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                        End Try

                        Try
                            GlobalVariable1.HormoniseColName()
                            GlobalVariable1.HormoniseWorksheetName()
                        Catch ex As Exception
                        End Try

                        Try
                            ' If the first five cells of row 2 are all empty, no stock item
                            ' matched the name. The whole grid is then cleared and only the
                            ' message is left in A1.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                                Globals.ThisAddIn.Application.Selection.ClearContents
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            End If
                        Catch ex As Exception
                        End Try

                        ' Leaves the selection at A1 on both the data path and the no-records
                        ' path.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception
                    End Try


                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' If formatting fails partway, the progress bar still ends and alerts come
                    ' back on, leaving whatever the refresh already wrote.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            Catch ex As Exception
                ' Catches unexpected failures in the query and refresh steps. The connection is
                ' closed if it is still held, and the error text is shown to the user.
                EndProgressBar()
                Try
                    If adoCon IsNot Nothing Then adoCon.Close()
                Catch
                End Try
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            End Try
        Catch ex As Exception
            EndProgressBar()
        End Try
        ' Runs after both success and handled failures. On those paths EndProgressBar may already
        ' have been called once.
        EndProgressBar()
    End Sub

End Class
