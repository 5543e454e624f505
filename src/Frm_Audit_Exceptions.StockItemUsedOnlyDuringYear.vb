' Builds an Excel worksheet listing stock items that start the year with a zero opening balance
' and have either no inward or no outward quantity. It connects to an ODBC data source through
' ADODB, runs a filtered query over StockItem, and pours the resulting recordset into a new sheet
' through an Excel QueryTable. The raw field names are then replaced with readable headings, and
' the method aligns, styles, filters, freezes and sorts the sheet. When the first data row is
' empty, the sheet is reduced to a single "No Records Found" cell. Every step uses the active
' workbook and active sheet, so the new sheet must stay active until the method ends.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Office.Tools
Imports WINCER_TAB.CustomTabControl
Imports System.Xml
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Dynamic
Imports Microsoft.Win32.TaskScheduler


Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The progress window shown at the start is closed at the end, after either the normal path or
    ''' the outer Catch has run. The two early Exit Sub paths return before reaching that Close
    ''' call.
    ''' </summary>
    Private Sub StockItemUsedOnlyDuringYear()
        Dim olecon As Object = Nothing
        Dim ole1 As Object
        Try
            WINCER_PF.processThread.Show("Loading Stock Items Used Only During Year Transactions...Please Wait")
            ' The DSN is chosen by process bitness: IntPtr.Size is 4 in a 32-bit process and 8 in
            ' a 64-bit one, so each process opens the driver registered under its own DSN.
            Try
                'Open Plant Connectivity
                If System.IntPtr.Size = 4 Then
                    'It's a 32bit editor (x86)
                    olecon = CreateObject("ADODB.Connection")
                    olecon.Open("DSN=TallyODBC_9000;")

                ElseIf System.IntPtr.Size = 8 Then
                    'It's a 64bit editor (x64)
                    olecon = CreateObject("ADODB.Connection")
                    olecon.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' Any failure to open the connection ends the method here, before a recordset or
                ' sheet has been created.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            Dim iRow As Integer = 1

            Try
                'Open Recordset to Fetch Data From TDL with XML Request
                ole1 = CreateObject("ADODB.Recordset")
                ' A CursorLocation of 3 is ADO's client-side cursor, so the recordset's rows are
                ' read into memory on the client.
                ole1.CursorLocation = 3
                ' The Where clause keeps an item only when its opening balance is 0 and its inward
                ' or outward quantity is 0. For example, opening 0, inward 50, outward 0 is kept;
                ' opening 0, inward 50, outward 30 is dropped; opening 10 is dropped whatever its
                ' movements. The 40 selected fields fix the column order that the headings and
                ' column letters below rely on.
                ole1.Open("Select $Name,$Parent,$Category,$BaseUnits,$OpeningBalance,$BasicValue,$BasicQty,$ReorderBase,$MinimumOrderBase,$OpeningRate,$_InwardQuantity,$_OutwardQuantity,$_ClosingBalance,$OpeningValue,$_InwardValue,$_OutwardValue,$_ClosingValue,$_ClosingRate,$_LastSaleDate,$_LastSaleParty,$_LastSalePrice,$_LastSaleQty,$_LastPurcDate,$_LastPurcParty,$_LastPurcPrice,$_LastPurcCost,$_LastPurcQty,$_Consumption,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance,$$Alias,$GSTTypeofSupply as [GSTTypeofSupply],$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess] From StockItem Where $OpeningBalance = 0 And ($_InwardQuantity = 0 Or $_OutwardQuantity = 0)", olecon, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection is closed here because this path exits before the normal close
                ' after the refresh.
                olecon.Close()
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try

            ' Sheets.Add makes the new sheet the active sheet, and every later ActiveSheet
            ' reference depends on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Excel refuses a sheet name that is already in the workbook, so a repeated run
                ' falls through to the Catch.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_StkItemsUsedOnlyCurrYr"
            Catch ex As Exception
                ' The fallback appends the current millisecond (0 to 999), for example
                ' "LL_StkItemsUsedOnlyCurrYr_437". That stays within Excel's 31-character limit.
                ' If this rename also throws, the outer Catch handles it.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_StkItemsUsedOnlyCurrYr" & "_" & Now.Millisecond
            End Try
            Dim qt As Excel.QueryTable

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception

            End Try
            ' The ADO recordset is passed as the QueryTable's connection and its rows land from
            ' A1. Row 1 receives the field names.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=ole1, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))

            GlobalVariable1.cDs = New DataSet()
            ' The refresh copies the rows into the cells, so the connection can be closed right
            ' after it.
            qt.Refresh()

            olecon.Close()
            olecon = Nothing
            Try

                Globals.ThisAddIn.Application.DisplayAlerts = False

                Globals.ThisAddIn.Application.Cells(1, 1).select()

                ' Selecting from A1 to the last contiguous filled cell on the right limits the
                ' following replace to the header row.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()

                ' With xlPart every "$" inside a heading is removed, so "$Name" becomes "Name" and
                ' "$$Alias" becomes "Alias".
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' The headings are written by position, column 1 to 40, in the same order as the
                ' Select list. Reordering or adding a field in the query without changing these
                ' cells would mislabel the columns.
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

                'TAB COLOR
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 33
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                'Freeze Header Row
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' FreezePanes freezes everything above the selected cell, so selecting row 2 keeps
                ' the header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                'Auto Fit and Horizontal Center For Header Row
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                ' The header row is centred and bolded after the whole used range was
                ' left-aligned, so these settings override that for row 1 only.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()


                ' The column letters map to query positions. E:S is Opening Balance to Last Sale
                ' Date, U:W is Last Sale Price to Last Purchase Date, and Y:AF is Last Purchase
                ' Price to Previous Quarter Balance. T and X, the party names, keep left
                ' alignment.
                Try
                    'Format Numeric Column
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:S2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    'Right Alignment
                    Globals.ThisAddIn.Application.ActiveSheet.Range("U2:W2").Select()
                    ' An entire-column selection is made from a single row-2 range, so the
                    ' alignment covers the whole column, including cells below the current data.
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("Y2:AF2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Try
                        ' Column R is Closing Rate. Each style change sits in its own Try, so a
                        ' missing "Comma" style skips only that column group.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("R").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("Y:AF").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try


                    ' AI is HSNDescription and stays left-aligned. AJ to AN are HSNCode and the
                    ' four tax columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("AI2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    Globals.ThisAddIn.Application.ActiveSheet.Range("AJ2:AN2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Try
                        ' Only AK:AN, IGST to Cess, get the Comma style. HSNCode in AJ is
                        ' right-aligned but left unstyled.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("AK:AN").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception
                    End Try

                    Try
                        'Add autofilter
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter applied from A1 spreads across the contiguous block that
                        ' starts at A1, so it covers every heading and data row.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception
                    End Try

                    'Replacing Space With "_" In Column Heading
                    Try
                        ' These calls run after the headings are written, so they work on the
                        ' readable names rather than the raw field names.
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try

                    Call GlobalVariable1.FreezeHeaderRow()

                    'If No records Found Then Write That In First Cell Of First Column

                    Try
                        ' The sheet counts as empty when the first five cells of row 2 are all
                        ' Nothing. In that case the whole grid is cleared and only the message in
                        ' A1 remains.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try
                    Try
                        Dim CL As String = Nothing
                        CL = "B"
                        Globals.ThisAddIn.Application.ActiveSheet.Range(CL & "2").Select()
                        ' The sort works on the first QueryTable of the sheet named by
                        ' CurrentSheetName, with column B (Parent) as the key. Any failure is
                        ' swallowed, so the sheet simply stays unsorted.
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort.SortFields.Clear()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(CL & "2"), SortOn:=Excel.XlSortOn.xlSortOnValues, Order:=Excel.XlSortOrder.xlAscending, DataOption:=Excel.XlSortDataOption.xlSortNormal)

                        ' Header = xlYes keeps row 1 out of the sort, so the headings stay on top
                        ' after Apply.
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort
                            .Header = Excel.XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Excel.Constants.xlBoth
                            .SortMethod = Excel.XlSortMethod.xlPinYin
                            .Apply()
                        End With
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()

                    Catch ex As Exception
                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception
                End Try
                ' DisplayAlerts is switched to False here on the normal path as well.
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' A formatting failure that escapes the inner handlers ends the progress bar and
                ' turns alerts back on. The data already on the sheet is kept.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
        Catch ex As Exception
            ' The connection may already be closed or Nothing at this point, so the Close call is
            ' guarded and any error from it is ignored before the message is shown.
            GlobalVariable1.EndProgressBar()
            Try
                If olecon IsNot Nothing Then olecon.Close()
            Catch
            End Try
            olecon = Nothing
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
        ' This Close runs after both the normal path and the outer Catch. The early Exit Sub paths
        ' never reach it.
        WINCER_PF.processThread.Close()
    End Sub


End Class
