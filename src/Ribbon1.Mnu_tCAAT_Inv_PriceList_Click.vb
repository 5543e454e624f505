' Imports two tables from an ODBC data source into new sheets of the active Excel workbook when a
' ribbon menu item is clicked. The handler first checks a shared flag, saves an unsaved workbook
' to a per-user temporary folder, and asks the user to confirm. It then opens the connection twice
' in sequence, once for stock balances and once for item settings, from the same PriceList table.
' Each result goes through a QueryTable onto a fresh sheet that gets fixed headers and formatting.
' Screen updating, alerts and the progress bar are switched off and on around the whole run, and a
' usage event is sent at the end.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports System.Diagnostics
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core
Imports System.Object
Imports Microsoft.Office.Interop.Excel
Imports System.Threading.Thread
Imports System.Deployment.Application
Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase


    ''' <summary>
    ''' Runs the balances import and then the settings import in that order, reusing one connection
    ''' variable, recordset variable and QueryTable variable for both. It returns early if the
    ''' TallyCrush check sets CrushTally to "Yes", if the user declines, or if a connection or
    ''' recordset cannot be opened. Those early returns skip the usage event at the end.
    ''' </summary>
    Private Sub Mnu_tCAAT_Inv_PriceList_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_InventoryBalances.Click
        Try
            TallyCrush()
            If CrushTally = "Yes" Then
                Exit Sub
            End If
            Try
                ' Alerts are turned off so that Excel does not stop SaveAs with a prompt.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim Wb_Path As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' A workbook that was never saved has a FullName with no backslash or forward slash.
                If (Wb_Path.Contains("\") Or Wb_Path.Contains("/")) = True Then

                Else
                    ' The date and time down to the millisecond keep repeat runs apart, e.g.
                    ' "Book1" on 5 Jan 2024 at 10:42:07.517 gives "Book1_20240105_104207_517.xlsx".
                    Dim fileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    ' If the folder is missing or the save fails, the empty Catch lets the import
                    ' carry on with the workbook still unsaved.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & fileName & ".xlsx", FileFormat:=XlFileFormat.xlOpenXMLWorkbook)
                End If
            Catch ex As Exception

            End Try

            ' Any answer except Yes restores alerts and screen updating and leaves. An unsaved
            ' workbook has already been saved above by this point.
            If MessageBox.Show("Do you want to import ""Inventory Balances"" from Tally? ", "eCAAT", Windows.Forms.MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> DialogResult.Yes Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Both flags stay off until the end, or until an error path turns them back on.
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Globals.ThisAddIn.Application.DisplayAlerts = False

            '***********************offline filters
            Try
                Dim offlinefiterstring_Inventory_Balances As String = Nothing
                Dim InvBal_Config As String = Nothing
                Dim Tablename As String = Nothing


                ' Sixteen fields, each with a "$" prefix, some renamed with "as [..]". Row 1 is
                ' later overwritten with sixteen fixed labels in this same order, so a field
                ' added, removed or moved here must be matched in the header labels below.
                offlinefiterstring_Inventory_Balances = "$Name,$Parent,$_BaseUnits as [Base Units],$_OpeningBalance as [Opening Balance],$_CreditTotals as [Credit Totals],$_ClosingBalance as [Closing Balance],$_OpeningValue as [Opening Value],$_InwardValue as [Inward Value],$_OutwardValue as [Outward Value],$_Consumption,$_ClosingValue as [Closing Value],$_ThisYearBalance as [This Year Balance],$_PrevYearBalance as [Previous Year Balance],$_ThisQuarterBalance as [This Quarter Balance],$_PrevQuarterBalance as [Previous Quarter Balance],$$Alias as [Alias]"
                'Fetching InvBal Pricing config from Tally
                InvBal_Config = "$Name,$Parent,$CostingMethod,$ValuationMethod,$BaseUnits,$AdditionalUnits,$IsBatchWiseOn,$IsPerishableOn,$IsAddable,$AsOriginal,$IgnorePhysicalDifference,$IgnoreNegativeStock,$TreatSalesasManufactured,$TreatPurchasesasConsumed,$TreatRejectsasScrap,$HasMfgDate,$AllowUseofExpiredItems,$IgnoreBatches,$IgnoreGodowns,$$Alias as [Alias]"
                ' Both queries read from this one table and differ only in their field lists.
                Tablename = "PriceList"

                ' Every return after this point calls EndProgressBar: on each connection or
                ' recordset failure, in the outer Catch, and after the second sheet is done.
                STartProgressBar()
                Dim qt As QueryTable
                Dim ADO_Connection As Object = Nothing
                Dim ADO_Recordset As Object = Nothing
                Dim defaultRowCounter As Integer

                '=============open connection ================='
                Try

                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one. The DSN is
                    ' picked to match the bitness of the Office host, because an ODBC driver of
                    ' one bitness cannot be loaded by the other.
                    If IntPtr.Size = 4 Then
                        '32 bit

                        ADO_Connection = CreateObject("ADODB.Connection")
                        ADO_Connection.Open("DSN=TallyODBC_9000;")

                    ElseIf IntPtr.Size = 8 Then
                        '64 bit

                        ADO_Connection = CreateObject("ADODB.Connection")
                        ADO_Connection.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                ' HttpReplace is called after each connection step, each call in its own empty
                ' Try, so a failure there never stops the import.
                Try
                    HttpReplace()
                Catch ex As Exception

                End Try


                '=================== This is for Default Data Copy Start =====================
                defaultRowCounter = 1
                '===============defaul code end=========================
                Try

                    ' CursorLocation 3 is the ADO client-side cursor, so the fetched rows are held
                    ' in the recordset object that is handed to the QueryTable. The query text
                    ' becomes, for example, "Select $Name,$Parent,... from  PriceList ".
                    ADO_Recordset = CreateObject("ADODB.Recordset")
                    ADO_Recordset.CursorLocation = 3
                    ADO_Recordset.Open("Select " & offlinefiterstring_Inventory_Balances & " from  " & Tablename & " ", ADO_Connection, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try

                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    ' The connection did open but the recordset did not, so it is closed before
                    ' returning.
                    ADO_Connection.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                ' GFName is a shared field, set before the log and sheet steps and left as
                ' "Inventory_Balances" after this run.
                GFName = "Inventory_Balances"


                Try
                    ' When TCAAT_Rerun_Status is "Yes", Exit Try skips the whole activity-log
                    ' block, so reruns log nothing. Any exception inside the block is swallowed
                    ' and never stops the import.
                    If TCAAT_Rerun_Status = "Yes" Then
                        Exit Try
                    End If

                    Try
                        GetCompanyName()
                    Catch ex As Exception

                    End Try

                    'NOTE: Activity Log starts
                    ALgReActualFuncName = "Inventory_Balances"
                    ' The ALg* and ActivityLog* fields are filled before TCAAT_AddTo_Table(1) is
                    ' called. Each Excel lookup below has its own empty Catch, so a failed lookup
                    ' leaves that field at its previous value instead of aborting the log.
                    ALgReFirstFld = gReFirstFld
                    ALgReSecFld = gReSecFld
                    Try
                        ActivityLogWrkBkName = Globals.ThisAddIn.Application.ActiveWorkbook.Name
                    Catch ex As Exception

                    End Try
                    Try
                        ' This is read before any sheet is added, so it records the sheet the user
                        ' was on, not the import sheet.
                        GlobalVariable1.ActivityLogWrkShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception

                    End Try
                    Try
                        GlobalVariable1.ActivityLogFilePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    Catch ex As Exception

                    End Try
                    ALgReintFld = "Inventory Balances"

                    TCAAT_AddTo_Table(1)

                Catch ex As Exception
                End Try

                Try
                    ' Sheets.Add inserts a new sheet and makes it the active sheet, and the
                    ' following steps rely on that.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Inventory_Balances"
                    Catch ex As Exception
                        ' Excel rejects a sheet name already used in the workbook. A second run on
                        ' the same workbook falls back to a millisecond suffix, for example 517
                        ' gives "Mst_Inventory_Balances_517", and 7 gives "_7" with no padding.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Inventory_Balances" & "_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try


                    ' Worksheets(ActiveSheet.index) resolves to the sheet just added. The open
                    ' recordset is the QueryTable's connection, so Refresh writes the field names
                    ' into row 1 and the rows below from A1 down.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ADO_Recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    qt.Refresh()
                Catch ex As Exception
                    ' Any failure while adding, naming or filling the sheet closes the connection.
                    ' Throw then passes the error to the outer handler, which ends the progress
                    ' bar and skips the settings import entirely.
                    ADO_Connection.Close()
                    Throw
                End Try

                ' The rows are already on the sheet, so the connection is closed and released. The
                ' settings import opens a new one.
                ADO_Connection.Close()
                ADO_Connection = Nothing

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Dim nt As Object = Globals.ThisAddIn.Application.ActiveSheet
                    ' The range runs from A1 rightward to the last filled cell before a blank,
                    ' which is the header row as returned by the query.
                    Dim cellColumn As Object = nt.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))

                    cellColumn.Select()
                    ' Removes every "$" inside the header cells (partial match). Only header cells
                    ' beyond the fixed labels that follow keep this stripped text.
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                         SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
                         SearchFormat:=False, ReplaceFormat:=False)
                    ' The sixteen labels overwrite row 1 in the order of
                    ' offlinefiterstring_Inventory_Balances.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Base Units"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Opening Balance"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Credit Totals"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Closing Balance"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Opening Value"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Inward Value"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Outward Value"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Consumption"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Closing Value"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "This Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Previous Year Balance"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "This Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Previous Quarter Balance"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Alias"
                    Dim lastRowNum As Integer = Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' With row 2 selected, FreezePanes splits above it, so row 1 stays visible
                    ' while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    ' A second AutoFit runs after the header is made bold, so widths fit the
                    ' bolder text.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                    ' This code block numeric values with comma
                    Try
                        Try
                            ' G:P are columns 7 to 16, from Opening Value to the last fetched
                            ' column. They are given the built-in Comma style.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("G:P").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try

                        Try
                            ' Row 2 of the same columns is widened to entire columns and
                            ' right-aligned. This overrides the left alignment set on the used
                            ' range above.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("G2:P2").Select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight

                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select
                            ' AutoFilter on A1 adds drop-downs to the contiguous block around it,
                            ' which is the header row and all fetched rows.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try

                        Try
                            HormoniseColName()
                            HormoniseWorksheetName()
                        Catch ex As Exception

                        End Try
                        ' FreezeHeaderRow sits outside the inner Trys. If it throws, the final A1
                        ' selection is skipped, but alerts are still turned back on right after.
                        FreezeHeaderRow()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

                    Catch ex As Exception

                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = True


                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

                '=============open connection ================='
                Try

                    ' The first connection was closed and set to Nothing, so a new one is opened
                    ' here with the same bitness choice.
                    If IntPtr.Size = 4 Then
                        '32 bit

                        ADO_Connection = CreateObject("ADODB.Connection")
                        ADO_Connection.Open("DSN=TallyODBC_9000;")

                    ElseIf IntPtr.Size = 8 Then
                        '64 bit

                        ADO_Connection = CreateObject("ADODB.Connection")
                        ADO_Connection.Open("DSN=TallyODBC64_9000;")

                    End If

                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    ' The balances sheet already built stays in the workbook. Only the settings
                    ' import is abandoned.
                    Exit Sub
                End Try


                Try
                    ADO_Recordset = CreateObject("ADODB.Recordset")
                    ADO_Recordset.CursorLocation = 3
                    ' The same table is queried with the twenty-field InvBal_Config list.
                    ADO_Recordset.Open("Select " & InvBal_Config & " from  " & Tablename & " ", ADO_Connection, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try


                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Information)
                    ADO_Connection.Close()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try

                Try
                    ' This second sheet is created by the same add-then-rename steps, including
                    ' the millisecond fallback for a name already in use.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "InvBal_PricingConfig"
                    Catch ex As Exception

                        Globals.ThisAddIn.Application.ActiveSheet.Name = "InvBal_PricingConfig" & "_" & Now.Millisecond
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception

                    End Try


                    ' Failures here are handled the same way as for the balances sheet: the
                    ' connection is closed and the error is rethrown to the outer handler.
                    qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ADO_Recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New DataSet
                    qt.Refresh()
                Catch ex As Exception
                    ADO_Connection.Close()
                    Throw
                End Try

                ' The second connection is released once its rows are on the sheet.
                ADO_Connection.Close()
                ADO_Connection = Nothing

                Try
                    '==========Start here
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Dim nt As Object = Globals.ThisAddIn.Application.ActiveSheet
                    Dim cellColumn As Object = nt.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight))

                    cellColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, _
                         SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, _
                         SearchFormat:=False, ReplaceFormat:=False)
                    ' These twenty labels follow the order of InvBal_Config and must stay in step
                    ' with it.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Costing Method"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Valuation Method"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Base Units"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Additional Units"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Is Batch wise On"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Is Perishable On"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Is Addable"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "As Original"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Ignore Physical Difference"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Ignore Negative Stock"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Treat Sales as Manufactured"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Treat Purchase Consumed"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Treat Reject as Scrap"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Has Mfg Date"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Allow Use of Expired Items"
                    Globals.ThisAddIn.Application.Cells(1, 18).value = "Ignore Batches"
                    Globals.ThisAddIn.Application.Cells(1, 19).value = "Ignore Godowns"
                    Globals.ThisAddIn.Application.Cells(1, 20).value = "Alias"
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' As on the balances sheet, selecting row 2 before FreezePanes keeps the
                    ' header row fixed.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select

                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception

                    End Try

                    Try


                        ' This sheet only goes through HormoniseColName. It gets no Comma style,
                        ' no right alignment and no HormoniseWorksheetName step, unlike the
                        ' balances sheet.
                        HormoniseColName()


                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.DisplayAlerts = True


                Catch ex As Exception
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                ' The normal path reaches this only after both sheets are built and formatted.
                EndProgressBar()
            Catch ex As Exception
                ' This catches the rethrows from either QueryTable step and any other unhandled
                ' failure after the prompt. Screen updating and alerts are turned back on just
                ' below.
                EndProgressBar()

            End Try
            ' Both flags are restored on the normal path and after the outer Catch.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

        End Try
        Try
            ' Task.Run starts the usage call on the thread pool without waiting for it. The Try
            ' guards only the start of the task, so an exception inside Add_MixPanel is not caught
            ' here. The event text joins "Stock Items -" with the menu label, followed by the
            ' group and parent menu labels.
            Task.Run(Function() GlobalFunctions.Add_MixPanel("Stock Items -" & Mnu_TCAAT_InventoryBalances.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
        Catch ex As Exception

        End Try
    End Sub


End Class
