' Imports stock item master data into a new Excel worksheet when the command-bar button is
' clicked. After the user confirms, it opens an ADODB connection to an ODBC DSN chosen by process
' bitness, selects 40 fields from StockItem, and binds the recordset to a QueryTable that writes
' the rows starting at A1. Unless the rerun status is "Yes", it first fills shared activity-log
' fields from the active workbook and then calls TCAAT_AddTo_Table(1). After the refresh it
' replaces the raw field names with readable captions, right-aligns and comma-styles numeric
' columns by letter, freezes the header row and adds an AutoFilter. Screen updating and alerts are
' switched off for the import and switched back on before each early Exit Sub and at the normal
' end.
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_PF
Imports Microsoft.Office.Tools.Excel
Imports System.ComponentModel
Imports Microsoft.Win32.TaskScheduler
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel.XlTotalsCalculation
Imports Microsoft.Office.Interop.Excel.XlChartType
Imports Microsoft.Office.Interop.Excel.XlDirection
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.Logging
Imports WINCER_GRD

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

#Region "Inventory Voucher Register"
    Private Sub Inven_Stock_ItemDetails_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Stock_ItemDetails.Click
        ' The outer Try swallows any exception that the inner handlers do not catch, so nothing
        ' propagates to the Office host from this click.
        Try
            ' Any answer other than Yes restores both application flags and returns before any
            ' connection or sheet is created.
            If MessageBox.Show("Do you want to import ""Stock Item Details report"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) <> DialogResult.Yes Then
                Application.DisplayAlerts = True
                Application.ScreenUpdating = True
                Exit Sub
            End If
            ' Suppresses redraws while cells are written and formatted one by one, and suppresses
            ' Excel prompts raised by the sheet operations below.
            Application.ScreenUpdating = False
            Application.DisplayAlerts = False
            ' Both objects are late-bound ADODB objects created by ProgID. They are declared
            ' outside the inner Try blocks so that the outer Catch can still close whichever of
            ' them remains open.
            Dim conODBC As Object = Nothing
            Dim rs As Object = Nothing
            Try
                Dim strQuerry As String = Nothing
                Dim RoleName As String = Nothing
                ' Field order fixes the column order. The 40 captions written after the refresh,
                ' and the column letters used for formatting, assume exactly this order. For
                ' example, $_ClosingRate is the 18th field, so it lands in column R, which later
                ' gets the Comma style. Adding or moving a field means updating all of these
                ' together.
                strQuerry = "$Name,$Parent,$Category,$BaseUnits,$OpeningBalance,$BasicValue,$BasicQty,$ReorderBase,$MinimumOrderBase,$OpeningRate,$_InwardQuantity,$_OutwardQuantity,$_ClosingBalance,$OpeningValue,$_InwardValue,$_OutwardValue,$_ClosingValue,$_ClosingRate,$_LastSaleDate,$_LastSaleParty,$_LastSalePrice,$_LastSaleQty,$_LastPurcDate,$_LastPurcParty,$_LastPurcPrice,$_LastPurcCost,$_LastPurcQty,$_Consumption,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance,$$Alias,$GSTTypeofSupply as [GSTTypeofSupply],$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess]"
                ' Used as the table name in the FROM clause of the query.
                RoleName = "StockItem"
                STartProgressBar()
                Dim qt As QueryTable
                Dim i As Integer
                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the bitness
                    ' of the Office host, not of the OS, decides which DSN is opened.
                    If IntPtr.Size = 4 Then ' 32bit machine
                        conODBC = CreateObject("ADODB.Connection")
                        conODBC.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then ' 64bit Machine
                        conODBC = CreateObject("ADODB.Connection")
                        conODBC.Open("DSN=TallyODBC64_9000;")
                    End If

                Catch ex As Exception
                    ' A failed Open leaves no usable connection, so nothing is closed here; the
                    ' user only sees a message before returning.
                    HttpReplace()
                    EndProgressBar()
                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                i = 1
                Try
                    ' CursorLocation 3 is adUseClient. The Open call below passes CursorType 1
                    ' (adOpenKeyset) and LockType 3 (adLockOptimistic).
                    rs = CreateObject("ADODB.Recordset")
                    rs.CursorLocation = 3

                    'Stock Item Details
                    rs.Open("Select " & strQuerry & " from  " & RoleName & " ", conODBC, 1, 3)

                    Try
                        HttpReplace()
                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    ' The connection did open at this point, so it is closed before returning when
                    ' the query itself fails.
                    HttpReplace()
                    EndProgressBar()
                    Application.ScreenUpdating = True
                    Application.DisplayAlerts = True
                    If conODBC IsNot Nothing Then conODBC.Close()
                    MessageBox.Show(" Tally is not opened. Please Open Tally and select Company.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    ' Called again on the success path; any exception it raises is ignored so the
                    ' import continues.
                    HttpReplace()
                Catch ex As Exception

                End Try
                '----- Added Code for Activity log ------
                GFName = "StockItemDetails"
                Try
                    ' Each activity-log field is read in its own Try, so a missing active workbook
                    ' or sheet leaves that field at its prior value instead of stopping the
                    ' import. These fields are captured before a new sheet is added, so they
                    ' describe the sheet that was active when the button was pressed.
                    If TCAAT_Rerun_Status = "Yes" Then

                    Else
                        Try
                            GetCompanyName()
                        Catch ex As Exception

                        End Try
                        ALgReActualFuncName = "StockItemDetails"
                        ' Copies the shared gReFirstFld and gReSecFld values into the activity-log
                        ' fields before TCAAT_AddTo_Table is called.
                        ALgReFirstFld = gReFirstFld
                        ALgReSecFld = gReSecFld
                        Try
                            ActivityLogWrkBkName = Application.ActiveWorkbook.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogWrkShtName = Application.ActiveSheet.Name
                        Catch ex As Exception

                        End Try
                        Try
                            ActivityLogFilePath = Application.ActiveWorkbook.FullName
                        Catch ex As Exception

                        End Try
                        ALgReintFld = "StockItemDetails"
                        TCAAT_AddTo_Table(1)
                    End If

                Catch ex As Exception

                End Try
                ' ---------------------------------------
                Application.ActiveWorkbook.Sheets.Add()
                Try
                    ' Sheets.Add makes the new sheet active, so ActiveSheet here is the new sheet.
                    ' If the name is already taken, the fallback appends the current millisecond
                    ' (0–999), for example StockItemDetails_457. If that name is taken too, the
                    ' exception reaches the outer Catch.
                    Application.ActiveSheet.Name = "StockItemDetails"
                Catch ex As Exception
                    Application.ActiveSheet.Name = "StockItemDetails" & "_" & Now.Millisecond
                End Try


                Try
                    Delimiters()
                Catch ex As Exception

                End Try


                ' The QueryTable reads straight from the open ADO recordset. Refresh writes the
                ' field names into row 1 and one record per row below them.
                qt = Application.Worksheets(Application.ActiveSheet.index).QueryTables.Add(Connection:=rs, Destination:=Application.Worksheets(Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet()
                ' Refresh is the step that pulls the rows, so it must run while both rs and
                ' conODBC are still open.
                qt.Refresh()

                ' The recordset and connection are closed only after Refresh, because Refresh is
                ' what pulls the rows out of the recordset.
                rs.Close()
                ' Setting the objects to Nothing after closing them makes the outer Catch's IsNot
                ' Nothing checks skip them, so they are not closed twice.
                rs = Nothing
                conODBC.Close()
                conODBC = Nothing
                Try
                    Application.DisplayAlerts = False
                    ' Row 1 holds the raw field names, such as "$Name" and "$$Alias". The range
                    ' runs from A1 to the last contiguous non-empty header cell, and every "$" in
                    ' it is removed.
                    Application.Cells(1, 1).select
                    Application.ActiveSheet.Range(Application.Selection, Application.Selection.End(XlDirection.xlToRight)).Select
                    Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' Captions are positional and overwrite the first 40 header cells; column 33
                    ' receives the $$Alias field.
                    Application.Cells(1, 1).value = "Name"
                    Application.Cells(1, 2).value = "Parent"
                    Application.Cells(1, 3).value = "Category"
                    Application.Cells(1, 4).value = "Base Units"
                    Application.Cells(1, 5).value = "Opening Balance"
                    Application.Cells(1, 6).value = "Basic Value"
                    Application.Cells(1, 7).value = "Basic Quantity"
                    Application.Cells(1, 8).value = "Re-order Base"
                    Application.Cells(1, 9).value = "Min Order Base"
                    Application.Cells(1, 10).value = "Opening Rate"
                    Application.Cells(1, 11).value = "Inward Quantity"
                    Application.Cells(1, 12).value = "Outward Quantity"
                    Application.Cells(1, 13).value = "Closing Balance"
                    Application.Cells(1, 14).value = "Opening Value"
                    Application.Cells(1, 15).value = "Inward Value"
                    Application.Cells(1, 16).value = "Outward Value"
                    Application.Cells(1, 17).value = "Closing Value"
                    Application.Cells(1, 18).value = "Closing Rate"
                    Application.Cells(1, 19).value = "Last Sale Date"
                    Application.Cells(1, 20).value = "Last Sale Party"
                    Application.Cells(1, 21).value = "Last Sale Price"
                    Application.Cells(1, 22).value = "Last Sale Quantity"
                    Application.Cells(1, 23).value = "Last Purchase Date"
                    Application.Cells(1, 24).value = "Last Purchase Party"
                    Application.Cells(1, 25).value = "Last Purchase Price"
                    Application.Cells(1, 26).value = "Last Pruchase Cost"
                    Application.Cells(1, 27).value = "Last Purchase Quantity"
                    Application.Cells(1, 28).value = "Consumption"
                    Application.Cells(1, 29).value = "This Year Balance"
                    Application.Cells(1, 30).value = "Previous Year Balance"
                    Application.Cells(1, 31).value = "This Quarter Balance"
                    Application.Cells(1, 32).value = "Previous Quarter Balance"
                    Application.Cells(1, 33).value = "Alias"
                    Application.Cells(1, 34).value = "GSTTypeofSupply"
                    Application.Cells(1, 35).value = "HSNDescription"
                    Application.Cells(1, 36).value = "HSNCode"
                    Application.Cells(1, 37).value = "IGST"
                    Application.Cells(1, 38).value = "CGST"
                    Application.Cells(1, 39).value = "SGST"
                    Application.Cells(1, 40).value = "Cess"
                    Application.ActiveSheet.Tab.ColorIndex = 33
                    Application.ActiveSheet.columns.autofit
                    Application.ActiveSheet.UsedRange.VerticalAlignment = XlVAlign.xlVAlignTop
                    Application.ActiveSheet.UsedRange.HorizontalAlignment = XlHAlign.xlHAlignLeft
                    Application.ActiveSheet.Columns("A").HorizontalAlignment = XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before setting FreezePanes freezes every row above it, so
                    ' the caption row stays visible while scrolling.
                    Application.ActiveSheet.Rows(2).Select()
                    Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Application.ActiveSheet.cells(1, 1).select

                    ' Below code will help to make the column text vertically alligned and horizontally center alligned and bold with color.
                    Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = XlVAlign.xlVAlignCenter
                    Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = XlHAlign.xlHAlignCenter
                    Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    Application.ActiveSheet.columns.autofit
                    ' Below code will help make the number cell to show values with 2 decimal value and also it will right align

                    Try
                        ' Letter ranges map to field positions. E–S are fields 5–19 (Opening
                        ' Balance to Last Sale Date), U–W are 21–23, and Y–AF are 25–32. Columns T
                        ' and X (the party names) are skipped and keep their left alignment.
                        Application.ActiveSheet.Range("E2:S2").Select
                        Application.Selection.entirecolumn.select
                        Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Application.ActiveSheet.Range("U2:W2").Select
                        Application.Selection.entirecolumn.select
                        Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Application.ActiveSheet.Range("Y2:AF2").Select
                        Application.Selection.entirecolumn.select
                        Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Try
                            Application.ActiveSheet.Columns("R").EntireColumn.Select()
                            ' Comma is a built-in Excel style. Each style step is wrapped
                            ' separately, so a failure in one does not skip the alignments that
                            ' follow.
                            Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            ' Y:AF covers Last Purchase Price through Previous Quarter Balance.
                            Application.ActiveSheet.Columns("Y:AF").EntireColumn.Select()
                            Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try


                        ' AI is HSNDescription (text, left-aligned), and AJ–AN are HSNCode through
                        ' Cess. The Comma style starts at AK, so HSNCode is right-aligned but not
                        ' number-formatted.
                        Application.ActiveSheet.Range("AI2").Select
                        Application.Selection.EntireColumn.Select
                        Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignLeft
                        Application.ActiveSheet.Range("AJ2:AN2").Select
                        Application.Selection.EntireColumn.Select
                        Application.Selection.HorizontalAlignment = XlHAlign.xlHAlignRight
                        Try
                            Application.ActiveSheet.Columns("AK:AN").EntireColumn.Select()
                            Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        ' Below code will help to make A1 cell to be active
                        Try
                            ' With only A1 selected, AutoFilter applies to the contiguous block of
                            ' data around it, which is the whole imported table.
                            Application.Range("A1").Select 'this will select the A1 cell after happening autofilter
                            Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try

                        Try
                            ' Runs after the captions and sheet name are set; any exception from
                            ' either call is ignored.
                            HormoniseColName()
                            HormoniseWorksheetName()

                        Catch ex As Exception

                        End Try
                        Application.ActiveSheet.cells(1, 1).select
                    Catch ex As Exception

                    End Try
                    Application.DisplayAlerts = True
                Catch ex As Exception
                    ' A formatting failure only restores alerts. The imported data stays on the
                    ' sheet, and no message is shown.
                    EndProgressBar()
                    Application.DisplayAlerts = True
                End Try
                EndProgressBar()
            Catch ex As Exception
                ' Reached for failures such as a second rename clash. It closes whichever ADODB
                ' objects are still set and reports ex.Message to the user.
                EndProgressBar()
                If rs IsNot Nothing Then rs.Close()
                If conODBC IsNot Nothing Then conODBC.Close()
                MessageBox.Show("Stock Item Details report could not be imported. " & ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try

            ' Restores the flags on both the success path and the reported-failure path.
            Application.ScreenUpdating = True
            Application.DisplayAlerts = True
        Catch ex As Exception

        End Try
    End Sub

#End Region
End Class
