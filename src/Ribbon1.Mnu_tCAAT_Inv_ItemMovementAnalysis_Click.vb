' Imports the stock-item configuration from Tally into a new worksheet of the active workbook when
' the ribbon's item-configuration menu is clicked. The single handler runs the TallyCrush check,
' saves an unsaved workbook to a per-user folder and asks the user to confirm. It then opens an
' ADODB connection through a Tally ODBC DSN picked by process bitness, pulls a client-side
' recordset into a QueryTable at A1, and reformats the result. Shared module state carries the
' run: CrushTally and TCAAT_Rerun_Status steer the flow, and the ActivityLog and ALg fields are
' filled before TCAAT_AddTo_Table records it.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Excel
Imports System.Net.Mail

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Despite its name, the handler is wired to the Click of Mnu_TCAAT_ItemConfiguration. The
    ''' outer Try swallows any exception silently, so the background call at the end still runs even
    ''' when the import fails.
    ''' </summary>
    Private Sub Mnu_tCAAT_Inv_ItemMovementAnalysis_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ItemConfiguration.Click
        Try
            TallyCrush()
            ' When CrushTally reads "Yes" after TallyCrush, the handler leaves before any
            ' application setting has been changed, so nothing needs restoring on this exit.
            If CrushTally = "Yes" Then
                Exit Sub
            End If
            Try
                ' Alerts are off so SaveAs does not stop on an Excel prompt. Any failure in the
                ' save is swallowed and the import still goes ahead.
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim path As String
                path = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' An unsaved workbook's FullName has no backslash or forward slash. Such a workbook is saved as
                ' .xlsx into the user's TemporaryFiles folder, so the activity log later records a
                ' real file path.
                If path.Contains("\") Or path.Contains("/") Then

                Else
                    Dim tst5 As String

                    ' The date and time down to the millisecond keep repeated saves apart, e.g.
                    ' Book1 on 5 Jan 2024 at 10:42:07.315 becomes "Book1_20240105_104207_315".
                    tst5 = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")

                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & tst5 & ".xlsx", XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)


                End If
            Catch ex As Exception

            End Try
            ' Both No and closing the dialog count as a refusal. Screen updating and alerts are
            ' switched back on before leaving, because alerts were switched off above.
            If Not MessageBox.Show("Do you want to import ""Stock Items Configuration"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            Else
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
            End If

            Try
                'The below variable are defined only for this procudure. it is used for checking connection.
                Dim objConnection As Object
                Dim objRecordSet As Object
                Dim connetionstring As String
                connetionstring = Nothing
                Dim selectquery As String
                selectquery = Nothing
                Dim fromquery As String
                fromquery = Nothing


                selectquery = "$Name,$PriceLevel as [Price Level],$Parent,$Category,$CostingMethod as [Costing Method],$ValuationMethod as [Valuation Method],$BaseUnits as [Basic Units],$AdditionalUnits as [Additional Units],$ExciseItemClassification as [Excise Item Classification],$ReOrderPeriod as [Re Order Period],$MinOrderPeriod as [Min Order Period],$ReOrderAsHigher as [Re Order As Higher],$MinOrderAsHigher as [Min Order as Higher],$ReOrderPeriodLength as [Re Order Period Length],$MinOrderPeriodLength as [Min Order Period Length],$MinOrderRoundLimit as [Min Order Round Limit],$$Alias as [Alias]"
                ' This second assignment is the one sent to Tally. Its 17 fields fix the column
                ' positions A through Q, which the header rewrite and the Yes/No passes on columns
                ' L and M below depend on. Adding, removing or reordering a field here means
                ' changing those column numbers too.
                selectquery = "$Name,$PriceLevel,$Parent,$Category,$CostingMethod,$ValuationMethod,$BaseUnits,$AdditionalUnits,$ExciseItemClassification,$ReOrderPeriod,$MinOrderPeriod,$ReOrderAsHigher,$MinOrderAsHigher,$ReOrderPeriodLength,$MinOrderPeriodLength,$MinOrderRoundLimit,$$Alias as [Alias]"
                ' The Tally collection named here is the source read by the FROM clause of the
                ' query.
                fromquery = "ItemMovementAnalysis"
                STartProgressBar()
                Dim qt As Microsoft.Office.Interop.Excel.QueryTable

                Try
                    ' IntPtr.Size is the pointer size of the running process: 4 under 32-bit
                    ' Office and 8 under 64-bit. The DSN must therefore match the bitness of the
                    ' Excel host, not of Windows.
                    If IntPtr.Size = 4 Then
                        ' System is 32bit
                        objConnection = CreateObject("ADODB.Connection")
                        objConnection.Open("DSN=TallyODBC_9000;")
                        '|| //Don't change the connection parameter, it is used to connect to Tally.
                    ElseIf IntPtr.Size = 8 Then
                        ' System is 64bit
                        objConnection = CreateObject("ADODB.Connection")
                        objConnection.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' If the connection cannot be opened, the progress bar is closed and the
                    ' application settings are restored before the user is told to open Tally. No
                    ' worksheet has been added at this point.
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Dim counter1 As Integer
                counter1 = 1
                Try
                    objRecordSet = CreateObject("ADODB.Recordset")
                    objRecordSet.CursorLocation = 3
                    ' The arguments 1 and 3 are the ADO constants adOpenKeyset and
                    ' adLockOptimistic, combined with the client cursor set just above.
                    objRecordSet.Open("Select " & selectquery & " from  " & fromquery & " ", objConnection, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    HttpReplace()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    ' The connection is closed here because this exit never reaches the Finally
                    ' further down that normally closes it.
                    If objConnection IsNot Nothing Then objConnection.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                'Cursotlocation = 3, is because not only this connection, also the all type of connection 
                'will not work if the connection is open at server site. The reason is to get the record count. This requires
                'that the complete resultset is retrieved and that the command for retreiving the resultset gives back 
                'the recordset at the client site.

                Try
                    HttpReplace()
                Catch ex As Exception

                End Try
                GFName = "Item Configuration"

                Try
                    ' On a rerun, the logging block is skipped. Otherwise the company name,
                    ' workbook, sheet and path are captured before TCAAT_AddTo_Table(1) writes the
                    ' entry. Each capture has its own Try, so one failure leaves that field as it
                    ' was and the others are still set. The sheet name captured is the one active
                    ' before the new sheet is added.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else
                        Try

                            GetCompanyName()

                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "Item Configuration"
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
                        ALgReintFld = "Item Configuration"

                        TCAAT_AddTo_Table(1)

                        '-------------------------------------------------------------------------------------------

                    End If
                Catch ex As Exception

                End Try


                Try
                ' Sheets.Add makes the new sheet active. Everything below addresses it only
                ' through ActiveSheet, so no other sheet may be activated in between.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Item_Configuration"
                Catch ex As Exception
                    ' A name already in the workbook makes the first rename throw. The fallback
                    ' appends the current millisecond (0 to 999), e.g.
                    ' "Mst_Item_Configuration_315".
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Item_Configuration_" & Now.Millisecond
                End Try


                Try
                    Delimiters()
                Catch ex As Exception

                End Try

                ' The recordset is written from A1 with its field names as row 1. The recordset and
                ' the connection are closed after Refresh has pulled the data, or when a step fails.
                qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=objRecordSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                qt.Refresh()
                Finally
                    objRecordSet.Close()
                    objConnection.Close()
                    objConnection = Nothing
                End Try
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False

                    ' The header row is taken from A1 to the last filled cell before a gap on the
                    ' right, and any "$" is stripped from it. The explicit header writes that
                    ' follow then overwrite all 17 titles anyway.
                    Globals.ThisAddIn.Application.Cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select

                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:= _
                                XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                                MatchCase:=False, SearchFormat:=False, ReplaceFormat:= _
                                False)

                    ' The titles follow the field order of the select list, one per column from A
                    ' to Q.
                    Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                    Globals.ThisAddIn.Application.Cells(1, 2).value = "Price Level"
                    Globals.ThisAddIn.Application.Cells(1, 3).value = "Parent"
                    Globals.ThisAddIn.Application.Cells(1, 4).value = "Category"
                    Globals.ThisAddIn.Application.Cells(1, 5).value = "Costing Method"
                    Globals.ThisAddIn.Application.Cells(1, 6).value = "Valuation Method"
                    Globals.ThisAddIn.Application.Cells(1, 7).value = "Basic Units"
                    Globals.ThisAddIn.Application.Cells(1, 8).value = "Additional Units"
                    Globals.ThisAddIn.Application.Cells(1, 9).value = "Excise Item Classification"
                    Globals.ThisAddIn.Application.Cells(1, 10).value = "Re Order Period"
                    Globals.ThisAddIn.Application.Cells(1, 11).value = "Min Order Period"
                    Globals.ThisAddIn.Application.Cells(1, 12).value = "Re Order As Higher"
                    Globals.ThisAddIn.Application.Cells(1, 13).value = "Min Order as Higher"
                    Globals.ThisAddIn.Application.Cells(1, 14).value = "Re Order Period Length"
                    Globals.ThisAddIn.Application.Cells(1, 15).value = "Min Order Period Length"
                    Globals.ThisAddIn.Application.Cells(1, 16).value = "Min Order Round Limit"
                    Globals.ThisAddIn.Application.Cells(1, 17).value = "Alias"

                    ' Column L holds Re Order As Higher. The range runs from L2 down to the last
                    ' filled cell before a gap. "-1" is replaced before "1" because the other
                    ' order would turn "-1" into "-Yes". Traced: -1 becomes Yes, 1 becomes Yes and
                    ' 0 becomes No.
                    Globals.ThisAddIn.Application.Cells(2, 12).select
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:= _
                                XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                                MatchCase:=False, SearchFormat:=False, ReplaceFormat:= _
                                False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:= _
                                XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                                MatchCase:=False, SearchFormat:=False, ReplaceFormat:= _
                                False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:= _
                                XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                                MatchCase:=False, SearchFormat:=False, ReplaceFormat:= _
                                False)

                    ' The same three replacements, in the same order, are applied to column M, Min
                    ' Order as Higher.
                    Globals.ThisAddIn.Application.Cells(2, 13).select

                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:= _
                                XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                                MatchCase:=False, SearchFormat:=False, ReplaceFormat:= _
                                False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:= _
                                XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                                MatchCase:=False, SearchFormat:=False, ReplaceFormat:= _
                                False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:= _
                                XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, _
                                MatchCase:=False, SearchFormat:=False, ReplaceFormat:= _
                                False)

                    'Add tab color to the sheet
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                    'Format the fields.
                    'Do column autofit and vertical alignment of data as top
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    ' Every imported cell is aligned top and left first. The header row and
                    ' columns N to P are then given their own alignment further down.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    'Horizontal alignment is default to left since imported 
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before FreezePanes freezes everything above it, so the
                    ' header row stays visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True


                    'Align appropriately the column header names with below code
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    '###End #Format the fields.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                    Try
                        ' Columns N, O and P (Re Order Period Length, Min Order Period Length and
                        ' Min Order Round Limit) are right-aligned over the left alignment set on
                        ' the used range.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("N2:P2").Select
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try
                    Try
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter on A1 applies to the contiguous block around A1, which is the
                        ' imported table with its header row.
                        Globals.ThisAddIn.Application.Selection.AutoFilter
                    Catch ex As Exception

                    End Try
                    Try
                        ' The two harmonising calls share one Try, so a failure in
                        ' HormoniseColName also skips HormoniseWorksheetName.
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try
                    FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                Catch ex As Exception
                    ' A formatting failure leaves the sheet partly formatted and shows no message.
                    ' Only the progress bar and alerts are restored here; screen updating is
                    ' switched back on after the outer block.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                EndProgressBar()
                ' Errors from the progress bar start through the import, such as a failed sheet
                ' add or Refresh, reach this point and are shown to the user by their message.
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ' This is reached on the normal path and after either catch above, so the application
            ' settings are restored whatever happened during the import.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        Catch ex As Exception

        End Try
        Try
            ' Task.Run starts the call on the thread pool without waiting, so the click returns at
            ' once. An exception thrown inside that task is not caught by this Try; the Try only
            ' covers starting the task.
            Task.Run(Function() Add_MixPanel("Stock Items -" & Mnu_TCAAT_ItemConfiguration.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
        Catch ex As Exception

        End Try

    End Sub

End Class
