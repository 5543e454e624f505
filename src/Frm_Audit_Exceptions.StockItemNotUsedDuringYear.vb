' Builds an Excel worksheet that lists Tally stock items showing no movement, by pulling every
' StockItem record over ODBC and then removing the items that had inward, outward or closing
' activity. An ADO connection and recordset feed a QueryTable on a newly added sheet. The header
' row is then relabelled, columns are aligned and number-formatted, and the rows are sorted by
' Parent. A temporary formula column marks each row, and rows marked FALSE are deleted. Most steps
' sit in their own Try blocks with empty handlers, so a failing step is skipped and the rest still
' run.
Option Explicit On
Imports Microsoft.Office.Tools.Excel
Imports PRISAREX_GRD.Grid
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices.Marshal
Partial Public Class Frm_Audit_Exceptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole import on the UI thread through late-bound COM calls, and relies on the
    ''' active workbook and the active sheet staying put between steps.
    ''' </summary>
    Private Sub StockItemNotUsedDuringYear()
        Dim qt As Microsoft.Office.Interop.Excel.QueryTable
        ' Both are typed as Object so the ADODB members resolve at run time. They start as Nothing
        ' so the outer handler can tell whether either was ever created.
        Dim oCmd As Object = Nothing
        Dim oRs As Object = Nothing
        Try
            ' This progress window is closed only by the last line of the method.
            PRISAREX_PF.processThread.Show("Loading Stock Items Not During Year Transactions...Please Wait")
            Dim x As Integer

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and ODBC data
                ' sources are registered separately for each bitness, so each case opens its own
                ' DSN name.
                If (System.IntPtr.Size = 4) Then
                    oCmd = CreateObject("ADODB.Connection")
                    oCmd.Open("DSN=TallyODBC_9000;")
                ElseIf (System.IntPtr.Size = 8) Then
                    oCmd = CreateObject("ADODB.Connection")
                    oCmd.Open("DSN=TallyODBC64_9000;")
                End If

            Catch ex As Exception
                ' Any failure to open the DSN is reported to the user as Tally not running, and
                ' the method exits.
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Try
                ' Called after each Tally step, with its exceptions ignored so the import carries
                ' on whatever it does.
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            x = 1

            Try
                oRs = CreateObject("ADODB.Recordset")
                ' In ADO, 3 is adUseClient, so the whole result set is held client-side. In the
                ' Open call, 1 is adOpenKeyset and 3 is adLockOptimistic. The forty fields in the
                ' SELECT fix the order of the sheet's columns, A through AN.
                oRs.CursorLocation = 3
                oRs.Open("Select $Name,$Parent,$Category,$BaseUnits,$OpeningBalance,$BasicValue,$BasicQty,$ReorderBase,$MinimumOrderBase,$OpeningRate,$_InwardQuantity,$_OutwardQuantity,$_ClosingBalance,$OpeningValue,$_InwardValue,$_OutwardValue,$_ClosingValue,$_ClosingRate,$_LastSaleDate,$_LastSaleParty,$_LastSalePrice,$_LastSaleQty,$_LastPurcDate,$_LastPurcParty,$_LastPurcPrice,$_LastPurcCost,$_LastPurcQty,$_Consumption,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance,$$Alias,$GSTTypeofSupply as [GSTTypeofSupply],$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess] From StockItem", oCmd, 1, 3)

                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                ' On a query failure the already-open connection is closed before the same message
                ' is shown.
                oCmd.Close()
                oCmd = Nothing
                GlobalVariable1.EndProgressBar()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Return
            End Try

            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception
            End Try

            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference depends
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

            Try
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_StockItemsNotUsedDurYr"
            Catch ex As Exception
                ' Setting the name throws if a sheet already has that name, so a millisecond
                ' suffix is added. Two runs within the same millisecond value could still collide,
                ' and that error reaches the outer handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "LL_StockItemsNotUsedDurYr_" & Now.Millisecond
            End Try

            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try

            ' Refresh copies the recordset into cells from A1 down, with a header row. After that
            ' the data lives in the sheet, which is why the recordset and connection can be closed
            ' right away.
            qt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=oRs, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            GlobalVariable1.cDs = New System.Data.DataSet
            qt.Refresh()
            oRs.Close()
            oRs = Nothing
            oCmd.Close()
            oCmd = Nothing

            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select()
                ' Selects A1 through the last contiguous filled cell in row 1, so the replace
                ' below only touches the header cells.
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=XlLookAt.xlPart, SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' These labels overwrite the headers by position, so column n must match the nth
                ' field in the SELECT. Adding or reordering a field means changing both places.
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

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                ' UsedRange covers the data as well, so every cell is top- and left-aligned first.
                ' The header row and the numeric columns then override this.
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                ' Row 2 is selected just before, so freezing panes keeps row 1 visible while
                ' scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                'FORMAT AMNT COLUMN
                Try
                    ' Right-aligns the numeric columns: E to S (Opening Balance to Last Sale
                    ' Date), U to W, and Y to AF. The party-name columns T and X stay
                    ' left-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E2:S2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("U2:W2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    Globals.ThisAddIn.Application.ActiveSheet.Range("Y2:AF2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    'OTHER
                    Try
                        ' Applies Comma style to R (Closing Rate) and, below, to Y:AF. Each is in
                        ' its own Try, so a missing style name only skips that one column group.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("R").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("Y:AF").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try
                    ' AI holds HSNDescription and stays left-aligned. AJ:AN hold HSNCode and the
                    ' four tax columns, and only the tax columns AK:AN get Comma style.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("AI2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Range("AJ2:AN2").Select()
                    Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("AK:AN").EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Catch ex As Exception

                    End Try

                    Try
                        ' Turns on AutoFilter for the header row. The row filter further down
                        ' reapplies AutoFilter on an explicit range that includes the helper
                        ' column.
                        Globals.ThisAddIn.Application.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Catch ex As Exception

                    End Try

                    Try
                        GlobalVariable1.HormoniseColName()
                        GlobalVariable1.HormoniseWorksheetName()
                    Catch ex As Exception
                    End Try

                    Try
                        ' When the first five cells of row 2 are all empty, the query returned no
                        ' rows. The sheet is then cleared and left with a single message.
                        ' A1:XFD1048576 is the full grid of a modern worksheet.
                        If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing) Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents()
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
                        End If
                    Catch ex As Exception
                    End Try

                    Try
                        Dim CT As String = Nothing
                        CT = "B"

                        ' Sorts ascending on column B (Parent), treating row 1 as a header. The
                        ' sort goes through the first QueryTable of the sheet named by
                        ' CurrentSheetName, and any failure leaves the rows in query order.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(CT & "2").Select()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort.SortFields.Clear()
                        Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort.SortFields.Add(Key:=Globals.ThisAddIn.Application.ActiveSheet.Range(CT & "2"), SortOn:=XlSortOn.xlSortOnValues, Order:=XlSortOrder.xlAscending, DataOption:=XlSortDataOption.xlSortNormal)
                        With Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(CurrentSheetName).QueryTables(1).Sort
                            .Header = XlYesNoGuess.xlYes
                            .MatchCase = False
                            .Orientation = Microsoft.Office.Interop.Excel.Constants.xlBoth
                            .SortMethod = XlSortMethod.xlPinYin
                            .Apply()
                        End With

                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                    End Try

                    Try
                        ' Taken before the column insert. It counts the header, so with 120 items
                        ' MyCount is 121 and the formula is filled over K2:K121.
                        Dim MyCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("K:K").Select()

                        ' Inserting a column at K shifts Inward Quantity, Outward Quantity and
                        ' Closing Balance to L, M and N. The R1C1 offsets 1, 2 and 3 point at
                        ' exactly those three cells.
                        Globals.ThisAddIn.Application.Selection.Insert(Shift:=XlDirection.xlToRight)

                        Globals.ThisAddIn.Application.ActiveSheet.Range("K2").Select()
                        ' TRUE means no movement. For example, 0, 0, 0 gives TRUE and the row is
                        ' kept, while 5, 0, 5 gives FALSE. The second test also keeps rows whose
                        ' three cells are all empty text.
                        Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "=IF(AND(RC[1]=0,RC[2]=0,RC[3]=0),TRUE,IF(AND(RC[1]="""",RC[2]="""",RC[3]=""""),TRUE,FALSE))"

                        Globals.ThisAddIn.Application.ActiveSheet.Range("K2").Select()

                        Try
                            ' AutoFill to an explicit range spreads the relative formula to every
                            ' data row. Its failure is ignored, which would leave rows below K2
                            ' unmarked.
                            Globals.ThisAddIn.Application.Selection.AutoFill(Destination:=Globals.ThisAddIn.Application.ActiveSheet.Range("K2:K" & MyCount))
                        Catch ex As Exception
                        End Try

                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Rows("2:" & MyCount & "").Select()

                        ' A1:AO covers the 40 data columns plus the helper column, so Field 11 is
                        ' the helper column K. Only rows showing FALSE stay visible.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$AO$" & MyCount & "").AutoFilter(Field:=11, Criteria1:="FALSE")
                        ' Rows 2 to MyCount are selected while the filter is active, so Excel
                        ' deletes only the visible FALSE rows. The TRUE rows survive in the hidden
                        ' part of the range.
                        Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                        Globals.ThisAddIn.Application.ActiveSheet.Range("K1").Select()
                        ' Clears the filter so the remaining rows show again. The helper column is
                        ' then deleted, which puts Inward Quantity back in K and restores the
                        ' 40-column layout.
                        Globals.ThisAddIn.Application.ActiveSheet.ShowAllData()
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("K:K").Delete()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Catch ex As Exception
                        ' Reached if any step from the count to the helper-column removal throws.
                        ' The steps already done stay in place, so the sheet can be left partly
                        ' filtered or with the helper column still present.
                        MessageBox.Show("The stock items could not be filtered. The sheet may still include items with movement.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End Try

                    ' Runs after the filter block whether it succeeded or not. A failure here
                    ' skips the final selection, but is caught by the surrounding handler.
                    GlobalVariable1.FreezeHeaderRow()
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.DisplayAlerts = False

            Catch ex As Exception
                ' A formatting failure that escapes the inner handlers ends the progress bar and
                ' turns Excel alerts back on.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try

        Catch ex As Exception
            ' Closes whichever ADO objects were opened and not yet closed. A State of 0 means
            ' closed in ADO. Errors from closing are ignored.
            GlobalVariable1.EndProgressBar()
            Try
                If oRs IsNot Nothing AndAlso oRs.State <> 0 Then oRs.Close()
                If oCmd IsNot Nothing AndAlso oCmd.State <> 0 Then oCmd.Close()
            Catch
            End Try
        End Try

        ' Runs after the outer Try finishes, whether normally or through its handler. The Return
        ' statements in the connection and query handlers exit before reaching it.
        PRISAREX_PF.processThread.Close()
    End Sub

End Class
