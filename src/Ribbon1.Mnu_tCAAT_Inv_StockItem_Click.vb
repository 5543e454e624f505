' Handles the stock item details menu click by importing Tally's StockItem table over ODBC into a
' new, formatted worksheet of the active Excel workbook. Control passes through an early
' CrushTally check, a save of a never-saved workbook to a per-user temporary folder, and a Yes/No
' prompt. It then opens an ADO connection matched to the process bitness, runs one select of forty
' fields, writes an activity-log entry unless in rerun mode, and pastes the rows through a
' QueryTable. Row 1 is then renamed by position, so the select-list order and the header and
' column-format lists must stay aligned. A Mixpanel usage event follows unless the run was
' cancelled or stopped by a connection or query failure.
Imports Microsoft.Office.Tools.Ribbon
Imports System.Xml
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.Data.OleDb
Imports System.Security.Permissions
Imports System.Data.SqlClient
Imports System.Threading.Thread
Imports System
Imports System.Environment
Imports System.Data
Imports System.Linq
Imports Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs
Imports System.Security.Cryptography
Imports T_CAAT.VBA.Interaction
Imports T_CAAT.SharedVariables
Imports System.Data.OleDb.OleDbConnection
Imports System.Net.Http
Imports System.Threading.Tasks
Imports Mixpanel


Partial Public Class Ribbon1
    Inherits RibbonBase

    ''' <summary>
    ''' Runs on the UI thread as a ribbon click handler; every Excel call below is late-bound
    ''' through Globals.ThisAddIn.Application and acts on whichever workbook, sheet and selection
    ''' are active at that moment.
    ''' </summary>
    Private Sub Mnu_tCAAT_Inv_StockItem_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Mnu_TCAAT_StockItemDetails.Click
        ' CrushTally is read right after TallyCrush runs; a value of "Yes" ends the handler before
        ' any save, prompt, import or usage event.
        TallyCrush()
        If CrushTally = "Yes" Then
            Exit Sub
        End If

        Try
            ' Alerts are turned off before the SaveAs below so it does not stop on a prompt; any
            ' failure in this block, such as having no active workbook, is swallowed and the
            ' import prompt still appears.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Dim fullName As String

            fullName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
            ' A workbook that has never been saved has a bare FullName such as "Book1" with no
            ' path separator; only that case is saved, and a workbook that already has a file is
            ' left as it is.
            If fullName.Contains("\") Or fullName.Contains("/") Then

            Else
                ' For example, "Book1" on 5 Jan 2024 at 10:37:02.512 becomes
                ' "Book1_20240105_103702_512", so an earlier temporary file is not overwritten.
                Dim GFilename As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                ' The sixth argument, False, is CreateBackup; after this SaveAs the active
                ' workbook's Name and FullName are those of the temporary .xlsx file.
                Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & GFilename & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
            End If
        Catch ex As Exception


        End Try

        Try
            ' Answering No restores both Excel settings and exits, so nothing is imported and no
            ' usage event is sent.
            Dim response = MessageBox.Show("Do you want to import " & Chr(34) & "Stock Item Details report" & Chr(34) & " from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If response = DialogResult.Yes Then
                ' Screen updating stays off while the sheet is built and is switched back on at
                ' the end of this branch, after success or after a caught error.
                Globals.ThisAddIn.Application.ScreenUpdating = False
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Try


                    ' where holds the select list and rptname the table; they are joined into a
                    ' query of the form "Select $Name,$Parent,... from  StockItem ".
                    Dim where As String = Nothing
                    Dim rptname As String = Nothing

                    'selective names

                    where = "$Name," &
                    "$Parent," &
                    "$Category," &
                    "$BaseUnits," &
                    "$OpeningBalance," &
                    "$BasicValue," &
                    "$BasicQty," &
                    "$ReorderBase," &
                    "$MinimumOrderBase," &
                    "$OpeningRate," &
                    "$_InwardQuantity," &
                    "$_OutwardQuantity," &
                    "$_ClosingBalance," &
                    "$OpeningValue," &
                    "$_InwardValue," &
                    "$_OutwardValue," &
                    "$_ClosingValue," &
                    "$_ClosingRate," &
                    "$_LastSaleDate," &
                    "$_LastSaleParty," &
                    "$_LastSalePrice," &
                    "$_LastSaleQty," &
                    "$_LastPurcDate," &
                    "$_LastPurcParty," &
                    "$_LastPurcPrice," &
                    "$_LastPurcCost," &
                    "$_LastPurcQty," &
                    "$_Consumption," &
                    "$_ThisYearBalance," &
                    "$_PrevYearBalance," &
                    "$_ThisQuarterBalance," &
                    "$_PrevQuarterBalance," &
                        "$$Alias,$GSTTypeofSupply as [GSTTypeofSupply],$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess]"

                    rptname = "StockItem"


                    ' The progress bar is started before connecting, so the early exits and the
                    ' normal end below call EndProgressBar.
                    STartProgressBar()
                    Dim qtTally As Excel.QueryTable
                    ' Late-bound ADO connection typed as Object, so its methods are resolved at
                    ' run time; it stays Nothing until one of the DSN branches opens it.
                    Dim Const_Conn_MS_Access_97_2003 As Object = Nothing
                    Dim recordset As Object = Nothing
                    Dim DatatypeEnum As Integer
                    'make connection
                    Try
                        ' IntPtr.Size is 4 in a 32-bit Excel process and 8 in a 64-bit one; a
                        ' process can load only ODBC drivers of its own bitness, so the data
                        ' source name is chosen to match.
                        If IntPtr.Size = 4 Then
                            Const_Conn_MS_Access_97_2003 = CreateObject("ADODB.Connection")
                            Const_Conn_MS_Access_97_2003.Open("DSN=TallyODBC_9000;")
                        ElseIf IntPtr.Size = 8 Then
                            Const_Conn_MS_Access_97_2003 = CreateObject("ADODB.Connection")
                            Const_Conn_MS_Access_97_2003.Open("DSN=TallyODBC64_9000;")

                        End If
                    Catch ex As Exception

                        ' When the connection cannot be opened, the progress bar is ended and both
                        ' Excel settings are restored before the message, and Exit Sub skips the
                        ' usage event at the end.
                        HttpReplace()
                        EndProgressBar()

                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub

                    End Try
                    DatatypeEnum = 1
                    Try
                        ' A client-side cursor (3), a keyset cursor type (1) and optimistic
                        ' locking (3) keep the fetched rows in the recordset that the QueryTable
                        ' reads later.
                        recordset = CreateObject("ADODB.Recordset")
                        recordset.CursorLocation = 3 ' adUseClient
                        ' A failing query lands in the catch below, which, unlike the connection
                        ' catch above, also closes the connection that was already opened.
                        recordset.Open("Select " & where & " from  " & rptname & " ", Const_Conn_MS_Access_97_2003, 1, 3) '3-adLockOptimistic

                        Try
                            HttpReplace()
                        Catch ex As Exception

                        End Try

                    Catch ex As Exception
                        HttpReplace()
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                        If Const_Conn_MS_Access_97_2003 IsNot Nothing Then Const_Conn_MS_Access_97_2003.Close()
                        MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End Try
                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                    GFName = "StockItemDetails"
                    Try
                        ' In rerun mode no activity-log entry is made; otherwise the shared ALg
                        ' and ActivityLog values are filled and TCAAT_AddTo_Table(1) is called
                        ' after them. Each read has its own Try, so one failure leaves the earlier
                        ' values set and still reaches the call, and a failure in the call itself
                        ' does not stop the import.
                        If TCAAT_Rerun_Status = "Yes" Then

                        Else
                            Try
                                GetCompanyName()
                            Catch ex As Exception
                            End Try

                            ALgReActualFuncName = "StockItemDetails"
                            ALgReFirstFld = gReFirstFld
                            ALgReSecFld = gReSecFld
                            Try
                                ' These names are read before the new sheet is added, so they
                                ' describe the workbook as it stands after any SaveAs above and
                                ' the sheet that was active before the import sheet.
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
                            ALgReintFld = "StockItemDetails"
                            TCAAT_AddTo_Table(1)
                        End If
                    Catch ex As Exception

                    End Try
                    ' Sheets.Add inserts the sheet before the active one and activates it; all the
                    ' code below works through ActiveSheet and Selection and relies on this sheet
                    ' staying active.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                    Try
                        ' Excel rejects a sheet name already used in the workbook, so a repeated
                        ' import falls back to a millisecond suffix, for example
                        ' "Mst_StockItemDetails_482".
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StockItemDetails"
                    Catch ex As Exception
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StockItemDetails" & "_" & Now.Millisecond
                    End Try
                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    Try
                        ' The ADO recordset itself is passed as the QueryTable connection; Refresh
                        ' writes the field names into row 1 and the data rows from row 2 down.
                        qtTally = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                        cDs = New DataSet
                        ' The connection is closed after Refresh has copied the rows to the
                        ' sheet.
                        qtTally.Refresh()
                    Finally
                        ' This Close runs whether or not the query table steps succeed.
                        Const_Conn_MS_Access_97_2003.Close()
                        Const_Conn_MS_Access_97_2003 = Nothing
                    End Try
                    'Formatting
                    Try
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' Starting at A1, End(xlToRight) extends the selection to the last filled
                        ' header cell before a blank one, and the Replace removes every "$" from
                        ' those header names.
                        Globals.ThisAddIn.Application.Cells(1, 1).select
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select
                        Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart,
                                   SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                        ' Headers are set by column number to match the select-list order; for
                        ' example column 19 (S) holds $_LastSaleDate and becomes "Last Sale Date",
                        ' and column 37 (AK) holds the field aliased as IGST.
                        Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                        Globals.ThisAddIn.Application.Cells(1, 2).value = "Parent"
                        Globals.ThisAddIn.Application.Cells(1, 3).value = "Category"
                        Globals.ThisAddIn.Application.Cells(1, 4).value = "Base Units"
                        Globals.ThisAddIn.Application.Cells(1, 5).value = "Opening Balance"
                        Globals.ThisAddIn.Application.Cells(1, 6).value = "Basic Value"
                        Globals.ThisAddIn.Application.Cells(1, 7).value = "Basic Quantity"
                        Globals.ThisAddIn.Application.Cells(1, 8).value = "Re-order Base"
                        Globals.ThisAddIn.Application.Cells(1, 9).value = "Min Order Base"
                        Globals.ThisAddIn.Application.Cells(1, 10).value = "Opening Rate"
                        Globals.ThisAddIn.Application.Cells(1, 11).value = "Inward Quantity"
                        Globals.ThisAddIn.Application.Cells(1, 12).value = "Outward Quantity"
                        Globals.ThisAddIn.Application.Cells(1, 13).value = "Closing Balance"
                        Globals.ThisAddIn.Application.Cells(1, 14).value = "Opening Value"
                        Globals.ThisAddIn.Application.Cells(1, 15).value = "Inward Value"
                        Globals.ThisAddIn.Application.Cells(1, 16).value = "Outward Value"
                        Globals.ThisAddIn.Application.Cells(1, 17).value = "Closing Value"
                        Globals.ThisAddIn.Application.Cells(1, 18).value = "Closing Rate"
                        Globals.ThisAddIn.Application.Cells(1, 19).value = "Last Sale Date"
                        Globals.ThisAddIn.Application.Cells(1, 20).value = "Last Sale Party"
                        Globals.ThisAddIn.Application.Cells(1, 21).value = "Last Sale Price"
                        Globals.ThisAddIn.Application.Cells(1, 22).value = "Last Sale Quantity"
                        Globals.ThisAddIn.Application.Cells(1, 23).value = "Last Purchase Date"
                        Globals.ThisAddIn.Application.Cells(1, 24).value = "Last Purchase Party"
                        Globals.ThisAddIn.Application.Cells(1, 25).value = "Last Purchase Price"
                        Globals.ThisAddIn.Application.Cells(1, 26).value = "Last Pruchase Cost"
                        Globals.ThisAddIn.Application.Cells(1, 27).value = "Last Purchase Quantity"
                        Globals.ThisAddIn.Application.Cells(1, 28).value = "Consumption"
                        Globals.ThisAddIn.Application.Cells(1, 29).value = "This Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 30).value = "Previous Year Balance"
                        Globals.ThisAddIn.Application.Cells(1, 31).value = "This Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 32).value = "Previous Quarter Balance"
                        Globals.ThisAddIn.Application.Cells(1, 33).value = "Alias"
                        Globals.ThisAddIn.Application.Cells(1, 34).value = "GSTTypeofSupply"
                        Globals.ThisAddIn.Application.Cells(1, 35).value = "HSNDescription"
                        Globals.ThisAddIn.Application.Cells(1, 36).value = "HSNCode"
                        Globals.ThisAddIn.Application.Cells(1, 37).value = "IGST"
                        Globals.ThisAddIn.Application.Cells(1, 38).value = "CGST"
                        Globals.ThisAddIn.Application.Cells(1, 39).value = "SGST"
                        Globals.ThisAddIn.Application.Cells(1, 40).value = "Cess"
                        Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33

                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        ' The used range is first aligned top and left; the column blocks below
                        ' override this only for number and date columns, so text columns such as
                        ' T (Last Sale Party), X (Last Purchase Party), AG (Alias) and AH
                        ' (GSTTypeofSupply) stay left aligned.
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                        Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                        ' Selecting row 2 before setting FreezePanes freezes everything above it,
                        ' so the header row stays visible while scrolling.
                        Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select
                        Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                        ' The entire-column alignments applied later also cover row 1, so header
                        ' cells in those columns take that column's alignment, not this centring.
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                        Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                        ' An error in this block skips the remaining formats but keeps those
                        ' already applied; each Comma style step has its own Try, so a failure
                        ' there does not stop the later steps.
                        Try
                            ' Right-aligns E:S (Opening Balance to Last Sale Date), U:W (Last Sale
                            ' Price to Last Purchase Date) and Y:AF (Last Purchase Price to
                            ' Previous Quarter Balance); a row-2 range widened with EntireColumn
                            ' gives whole columns.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("E2:S2").Select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Globals.ThisAddIn.Application.ActiveSheet.Range("U2:W2").Select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                            Globals.ThisAddIn.Application.ActiveSheet.Range("Y2:AF2").Select
                            Globals.ThisAddIn.Application.Selection.entirecolumn.select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Try
                                ' Comma number style is applied to R (Closing Rate) and Y:AF; the
                                ' other columns in E:Q keep their existing number format.
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("R").EntireColumn.Select
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Catch EX As Exception

                            End Try
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("Y:AF").EntireColumn.Select
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Catch EX As Exception

                            End Try
                            ' AI (HSNDescription) is set back to left and AJ:AN (HSNCode, IGST,
                            ' CGST, SGST, Cess) to right; only AK:AN, the four tax columns, get
                            ' Comma style, so HSNCode is not shown with digit separators.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("AI2").Select
                            Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                            Globals.ThisAddIn.Application.ActiveSheet.Range("AJ2:AN2").Select
                            Globals.ThisAddIn.Application.Selection.EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                            Try
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("AK:AN").EntireColumn.Select
                                Globals.ThisAddIn.Application.Selection.Style = "Comma"
                            Catch EX As Exception

                            End Try

                            Try
                                ' AutoFilter on the single cell A1 applies the filter to its
                                ' current region, which is the imported table.
                                Globals.ThisAddIn.Application.Range("A1").Select()
                                Globals.ThisAddIn.Application.Selection.AutoFilter
                            Catch EX As Exception

                            End Try
                            Try
                                ' Called once the headers are final; a failure in either call is
                                ' ignored and FreezeHeaderRow still runs.
                                Call HormoniseColName()
                                Call HormoniseWorksheetName()
                            Catch EX As Exception

                            End Try
                            Call FreezeHeaderRow()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select


                        Catch EX As Exception

                        End Try
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    Catch ex As Exception
                        EndProgressBar()
                        Globals.ThisAddIn.Application.DisplayAlerts = True
                    End Try
                    ' Reached after the formatting block whether or not it failed; the catch just
                    ' above may already have ended the progress bar.
                    EndProgressBar()


                Catch ex As Exception
                    ' Errors not caught nearer, including a Refresh failure raised after the
                    ' Finally has closed the connection, are shown here; the handler then restores
                    ' both settings and still reaches the usage event.
                    EndProgressBar()
                    MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                Globals.ThisAddIn.Application.ScreenUpdating = True
                Globals.ThisAddIn.Application.DisplayAlerts = True

            Else
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            ' Task.Run sends the usage event on a thread-pool thread, so the handler returns
            ' without waiting; this Try covers only starting the task, not failures inside it. The
            ' event name is "Stock Items -" followed by the menu label.
            Task.Run(Function() Add_MixPanel($"Stock Items -{Mnu_TCAAT_StockItemDetails.Label}", Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
        Catch ex As Exception
        End Try
    End Sub

End Class
