' Imports a ribbon menu handler that copies stock group records from an ODBC data source into a
' new worksheet of the active workbook and formats them as a report. The steps run in a fixed
' order. First comes an early gate through TallyCrush and CrushTally, then an unsaved workbook is
' saved, and a Yes/No prompt follows. Next an ADODB connection and a client-side recordset are
' opened, an activity-log entry is written unless a rerun flag is set, and a QueryTable writes the
' recordset at A1. Once the data lands, the header row is renamed, columns are aligned and styled,
' and an empty result becomes a one-line message. DisplayAlerts and ScreenUpdating stay off during
' the import and are turned back on at the common exit; both normal completion and the early skip
' end at Out2.
Imports System
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data
Imports System.Windows.Forms
Imports System.Management
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net.WebRequestMethods
Imports System.Diagnostics
Imports Newtonsoft.Json.Linq
Imports System.Web.UI
Imports Microsoft.Win32
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports Mixpanel
Imports System.Text.RegularExpressions


Partial Public Class Ribbon1
    Inherits RibbonBase

  
    ''' <summary>
    ''' Returns without touching the workbook when the user answers No or when the connection or
    ''' query fails. Those early returns restore DisplayAlerts and ScreenUpdating themselves because
    ''' they skip the shared restore near the end.
    ''' </summary>
    Private Sub Mnu_Inventory_StockGroupDetails_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_StockGroupDetails.Click
        ' TallyCrush runs first and its outcome is read from the shared CrushTally field. When
        ' that is "Yes" the whole import is skipped and only the step at Out2 runs.
        Call TallyCrush()
        If CrushTally = "Yes" Then GoTo Out2
        Try
            ' Alerts are off before SaveAs so Excel does not prompt. Any failure in this block is
            ' swallowed, and the import goes on with the workbook as it is.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim Str1 As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ' An unsaved workbook has no backslash or forward slash in FullName. It is saved under the per-user
            ' TemporaryFiles folder so the activity log below gets a real path. Date and time
            ' down to the millisecond are added to the name so no file name is reused.
            If Str1.Contains("\") Or Str1.Contains("/") Then

            Else
                ' For a workbook named Book1 saved at 14:05:09.123, the name ends in _140509_123
                ' after the date part, and .xlsx is appended on the next line.
                Dim CommonDTNew = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                ' The sixth positional SaveAs argument is CreateBackup, passed as False. The three
                ' empty slots before it leave the password and read-only options at their
                ' defaults.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & CommonDTNew & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
            End If

        Catch ex As Exception

        End Try

        ' Starts as Yes so the variable holds a value before the prompt. Only an explicit No
        ' answer leaves the method here.
        Dim MyValue As DialogResult = vbYes

        Try
            ' vbYes and vbNo share their values with DialogResult.Yes and DialogResult.No (6 and
            ' 7), so comparing the MessageBox result with vbNo works.
            MyValue = MessageBox.Show("Do you want to import ""Stock Group Details report"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If MyValue = vbNo Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            ' Declared outside the inner Try blocks so the outer catch can still reach it and
            ' close it.
            Dim strConnection As Object = Nothing
            Try
                Dim FldList As String = Nothing
                Dim TdlName As String = Nothing
                ' The 19 fields here map one to one, in order, onto the headers written into A1:S1
                ' after loading. Adding, removing or reordering a field means changing those
                ' header cells and the column formatting as well.
                FldList = "$Name,$Parent,$_BaseUnits,$_OpeningBalance,$_OpeningValue,$_InwardQuantity,$_InwardValue,$_OutwardQuantity,$_OutwardValue,$_ClosingBalance,$_ClosingValue,$_Consumption,$_ThisYearBalance,$_HSNDescription,$_HSNCode,$_IntegratedTax,$_CentralTax,$_StateTax,$_Cess"
                TdlName = "StockGroup"
                Dim Qt As Excel.QueryTable
                Dim rs As Object = Nothing
                Dim isrun As Integer
                Try

                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN
                    ' matching the process bitness is opened. Any failure to open is reported as
                    ' the source not being open, and the method returns.
                    If IntPtr.Size = 4 Then
                        strConnection = CreateObject("ADODB.Connection") : strConnection.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        strConnection = CreateObject("ADODB.Connection") : strConnection.Open("DSN=TallyODBC64_9000;")
                    End If


                Catch ex As Exception
                    Call HttpReplace()
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                isrun = 1
                Try
                    ' CursorLocation 3 is adUseClient, and the Open arguments 1 and 3 are
                    ' adOpenKeyset and adLockOptimistic. The query reads Select followed by the
                    ' field list, then From StockGroup.
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3
                    rs.Open("Select " & FldList & " From " & TdlName & "" & "", strConnection, 1, 3)
                    Try
                        Call HttpReplace()
                    Catch ex As Exception ''Just Exit
                    End Try
                Catch ex As Exception
                    Call HttpReplace()
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The connection from the step above is closed here because this path returns
                    ' before the normal Close after the refresh.
                    strConnection.Close()
                    strConnection = Nothing
                    Exit Sub
                End Try
                Try
                    Call HttpReplace()
                Catch ex As Exception ''Just Exit
                End Try

                '''''''''''''''''''''''''''''Activity log

                GFName = "StockGroupDetails"
                Try

                    ' When TCAAT_Rerun_Status is "Yes", control jumps to aaa and no log entry is
                    ' written. Otherwise bbb fills the shared ALg and ActivityLog fields and then
                    ' calls TCAAT_AddTo_Table(1).
                    If TCAAT_Rerun_Status = "Yes" Then GoTo aaa Else GoTo bbb
bbb:
                    Try
                        ' Each lookup below has its own empty catch. A single failure leaves that
                        ' field holding its earlier value without stopping the rest of the entry.
                        Call GetCompanyName()
                    Catch ex As Exception
                        ''Just Exit
                    End Try
                    ALgReActualFuncName = "StockGroupDetails"
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld

                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception
                        ''Just Exit 
                    End Try

                    Try
                        ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                        ''Just Exit 
                    End Try

                    Try
                        ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception
                        ''Just Exit 
                    End Try

                    ALgReintFld = "Master Info"

                    TCAAT_AddTo_Table(1)

                    GoTo aaa
aaa:
                Catch ex As Exception
                End Try

                Try
                    ' Places the new sheet after the active one. If that fails, Sheets.Add with no
                    ' arguments inserts it before the active sheet instead.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add(, Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(Globals.ThisAddIn.Application.ActiveSheet.Name))
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                End Try
                Try
                    ' A duplicate sheet name is rejected, so the fallback appends the current
                    ' second, giving for example Mst_StockGroupDetails_42. A second clash inside
                    ' that fallback is caught by the outer handler, which reports that the import
                    ' failed.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StockGroupDetails"
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StockGroupDetails" & "_" & Now.Second
                End Try
                Try
                    Call Delimiters()
                Catch ex As Exception : End Try
                ' The QueryTable is bound to the open recordset and anchored at A1 of the active
                ' sheet. Refresh copies the rows with field names in row 1, after which the
                ' connection is no longer needed and is closed.
                Qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                Qt.Refresh()
                strConnection.Close()
                strConnection = Nothing
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    ' Selects the contiguous header cells from A1 rightward and removes every $
                    ' from them. The fixed names written next then set the final headers for A
                    ' through S.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "StockItem"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "StockGroup"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "BaseUnits"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "OpeningBalance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "OpeningValue"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "InwardQuantity"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "InwardValue"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "OutwardQuantity"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "OutwardValue"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "ClosingBalance"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "ClosingValue"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Consumption"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "ThisYearBalance"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "HSNDescription"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "HSNCode"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "IntegratedTax"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "CentralTax"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "StateTax"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Cess"
                    'COLOUR TAB
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    ' Autofit runs twice: once here after the headers change, and again after the
                    ' header row is bolded, since bold text widens the cells.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' Format shett
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Left align col
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes everything above it, so
                    ' the header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    ' Format  
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Try
                        ' Selecting a cell in row 2 and extending the selection to EntireColumn
                        ' formats whole columns. Names and groups in A–C and the description in N
                        ' are left aligned, while D–M and O–S are right aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2:C2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        ' Right Align
                        Globals.ThisAddIn.Application.ActiveSheet.Range("D2:M2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        ' Left Align
                        Globals.ThisAddIn.Application.ActiveSheet.Range("N2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        ' Right Align
                        Globals.ThisAddIn.Application.ActiveSheet.Range("O2:S2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Globals.ThisAddIn.Application.ActiveSheet.Range("E2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("G2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("I2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Globals.ThisAddIn.Application.ActiveSheet.Range("K2:M2").Select
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select
                            ' Turns on AutoFilter for the data block that contains A1, using row 1
                            ' as the filter header.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                        Catch ex As Exception
                            ''Just Exit 
                        End Try
                        Try
                            Call HormoniseColName()
                            Call HormoniseWorksheetName()
                        Catch ex As Exception
                            ''I was not working at times
                        End Try
                        Try
                            ' Clear the sheet if the first five columns of the second row are empty
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                                ' A1:XFD1048576 covers the full grid of an .xlsx sheet, so the
                                ' header row is cleared along with any data.
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                                Globals.ThisAddIn.Application.Selection.ClearContents()
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                            End If
                        Catch ex As Exception
                            ''Do nothing
                        End Try

                        'freeze header row
                        Call FreezeHeaderRow()
                        'end freeze header row
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try
                    ' Alerts stay off here and are only turned back on at the common exit below.
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                Catch ex As Exception

                    ' Catches failures in the header renaming before the inner formatting block.
                    ' The progress bar is ended and alerts restored, then execution continues to
                    ' the common exit.
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True

                End Try

                ' ScreenUpdating is left off at this point, and the common exit below turns it
                ' back on before the method ends.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = False

            Catch ex As Exception
                ' Covers failures after the connection opened, such as the sheet-name fallback,
                ' QueryTable creation or Refresh. strConnection is set to Nothing right after a
                ' successful Close, so the IsNot Nothing test closes it only when the failure
                ' happened before that point.
                Call EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Stock Group Details report could not be imported from Tally. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                If strConnection IsNot Nothing Then
                    strConnection.Close()
                    strConnection = Nothing
                End If

            End Try
        Catch ex As Exception

        End Try

        ' This is the common exit for the normal path and for the handled errors, restoring both
        ' Excel settings.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
' Out2 is reached both by the early skip at the start and by every path that gets past the common
' exit.
Out2:
        Try
            ' Task.Run queues Add_MixPanel on the thread pool without waiting, so the handler
            ' returns at once. The catch covers only starting the task, because an exception
            ' thrown inside it stays in the returned task.
            Dim MixPanelData = Task.Run(Function() Add_MixPanel("Stock Items -" & Mnu_TCAAT_StockGroupDetails.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
        Catch ex As Exception
        End Try
    End Sub

End Class
