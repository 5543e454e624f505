' Copies the excisable manufactured item list from an ODBC data source into a new Excel worksheet,
' then formats it as a report. The method starts the progress bar and opens an ADODB connection
' whose DSN depends on process bitness. It then opens a client-side recordset over a fixed column
' list and adds a sheet. A QueryTable on that sheet is bound to the recordset and refreshed, after
' which the recordset and connection are closed. Finally the headers are renamed, the sheet is
' aligned, frozen, styled and filtered, and the empty-result case is handled. It sets the shared
' form fields GFName, CurrentSheetName and cDs.
Imports System.Data.OleDb
Imports Excel = Microsoft.Office.Interop.Excel


Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' A failure to connect or to run the query shows a message and returns early, while most
    ''' formatting errors are swallowed so that the sheet is still produced.
    ''' </summary>
    Public Sub Compliances_ExciseItemList()

        Try
            Dim cCompany As String = Nothing
            Dim cGroup As String = Nothing
            ' The 44 fields, in order, become columns A through AR, so their order must match the
            ' header cells written later (for example, the 24th field $_ClosingBalance becomes
            ' column X, "Closing Balance").
            cCompany = "$Name,$PriceLevel,$Parent,$Category,$TaxClassificationName,$CostingMethod,$ValuationMethod,$BaseUnits,$ExciseItemClassification,$BasicTariffType,$VatCommodity,$VatBaseUnit,$ReOrderPeriod,$MinOrderPeriod,$ReOrderAsHigher,$MinOrderAsHigher,$OpeningBalance,$OpeningValue,$BasicValue,$BasicQty,$ReorderBase,$MinimumOrderBase,$OpeningRate,$_ClosingBalance,$_InwardQuantity,$_OutwardQuantity,$_ClosingValue,$_InwardValue,$_OutwardValue,$_ClosingRate,$_LastSaleDate,$_LastSaleParty,$_LastSalePrice,$_LastSaleQty,$_LastPurcDate,$_LastPurcParty,$_LastPurcPrice,$_LastPurcCost,$_LastPurcQty,$_Consumption,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance"
            ' The name of the collection that the SELECT reads from.
            cGroup = "ExciseMfgrExcisableItemList"

            GlobalVariable1.STartProgressBar()

            Dim qTable As Microsoft.Office.Interop.Excel.QueryTable
            Dim con As Object = Nothing
            Dim cmd As Object = Nothing

            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and the DSN name is
                ' chosen to match that bitness.
                If IntPtr.Size = 4 Then
                    'Get your code to run in 32 bit
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    'Get your code to run in 64 bit 
                    con = CreateObject("ADODB.Connection")
                    con.Open("DSN=TallyODBC64_9000;")

                End If
            Catch ex As Exception
                ' When the connection can't be opened, the progress bar is stopped and screen
                ' updating is restored before returning, so Excel isn't left frozen.
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End Try

            Dim index As Integer = 1


            Try
                cmd = CreateObject("ADODB.Recordset")
                ' 3 is adUseClient, so the rows are fetched to the client. In the Open call, 1 is
                ' adOpenKeyset and 3 is adLockOptimistic.
                cmd.CursorLocation = 3
                cmd.Open("Select " & cCompany & " from  " & cGroup & " ", con, 1, 3)
                Try
                    ' Any error from HttpReplace is ignored so the import goes on.
                    HttpReplace()
                Catch ex As Exception

                End Try
            Catch ex As Exception
                ' When the query fails, the open connection is closed before the same message is
                ' shown and the method returns.
                If con IsNot Nothing Then con.Close()
                EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return

            End Try


            Try
                ' As above, any error here is ignored.
                HttpReplace()
            Catch ex As Exception

            End Try

            GFName = "ExciseItemList"
            ' Sheets.Add makes the new sheet active, and every later ActiveSheet reference depends
            ' on that.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try

                ' Renaming fails if a sheet with this name already exists. The fallback appends
                ' the current millisecond (0 to 999), for example "Mst_ExciseItemList_417".
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ExciseItemList"
                ' Records the name that was actually applied, whichever branch ran.
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ExciseItemList_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try

            Try
                ' Any error from Delimiters is ignored.
                Delimiters()
            Catch ex As Exception

            End Try

            Try
                ' The QueryTable takes the open recordset as its connection and writes at A1 of
                ' the active sheet. Refresh writes the field names (still carrying "$") into row 1
                ' and the data from row 2.
                qTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=cmd, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                cDs = New DataSet
                qTable.Refresh()
            Finally
                Try
                    ' The Finally block closes the recordset and connection even if Refresh
                    ' throws. That exception then reaches the outer Catch, which shows the
                    ' import-failed message.
                    cmd.Close()
                Catch
                End Try
                'Make sure to close the connection
                con.Close()
                con = Nothing
            End Try

            'This is for the formating of the result

            Try
                With Globals.ThisAddIn.Application
                    ' Alerts stay off while formatting, for example so that Replace finding
                    ' nothing raises no prompt. They are turned back on at the end of this block
                    ' or in its Catch.
                    .DisplayAlerts = False

                End With


                Globals.ThisAddIn.Application.Cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Selects from A1 rightward to the last contiguous filled header cell, which
                    ' limits the "$" replacement to the header row.
                    .Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                End With

                ' Partial match removes the prefix, for example "$Name" becomes "Name" and
                ' "$_LastSaleDate" becomes "_LastSaleDate".
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:= _
                    Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                        ReplaceFormat:=False)

                ' Headers are assigned by column position, so any change to the field list in
                ' cCompany needs a matching change here.
                Globals.ThisAddIn.Application.Cells(1, 1).value = "Name"
                Globals.ThisAddIn.Application.Cells(1, 2).value = "Price Level"
                Globals.ThisAddIn.Application.Cells(1, 3).value = "Parent"
                Globals.ThisAddIn.Application.Cells(1, 4).value = "Category"
                Globals.ThisAddIn.Application.Cells(1, 5).value = "Tax Classification Name"
                Globals.ThisAddIn.Application.Cells(1, 6).value = "Costing Method"
                Globals.ThisAddIn.Application.Cells(1, 7).value = "Valuation Method"
                Globals.ThisAddIn.Application.Cells(1, 8).value = "Base Units"
                Globals.ThisAddIn.Application.Cells(1, 9).value = "Excise Item Classification"
                Globals.ThisAddIn.Application.Cells(1, 10).value = "Basic Tariff Types"
                Globals.ThisAddIn.Application.Cells(1, 11).value = "VAT Commodity"
                Globals.ThisAddIn.Application.Cells(1, 12).value = "VAT Base Unit"
                Globals.ThisAddIn.Application.Cells(1, 13).value = "Re_Oder Period"
                Globals.ThisAddIn.Application.Cells(1, 14).value = "Min Order Period"
                Globals.ThisAddIn.Application.Cells(1, 15).value = "Re_Order As Higher"
                Globals.ThisAddIn.Application.Cells(1, 16).value = "Min Order As Higher"
                Globals.ThisAddIn.Application.Cells(1, 17).value = "Opening Balance"
                Globals.ThisAddIn.Application.Cells(1, 18).value = "Opening Value"
                Globals.ThisAddIn.Application.Cells(1, 19).value = "Basic Value"
                Globals.ThisAddIn.Application.Cells(1, 20).value = "Basic Quantity"
                Globals.ThisAddIn.Application.Cells(1, 21).value = "Re_Order Base"
                Globals.ThisAddIn.Application.Cells(1, 22).value = "Minimum Order Base"
                Globals.ThisAddIn.Application.Cells(1, 23).value = "Opening Rate"
                Globals.ThisAddIn.Application.Cells(1, 24).value = "Closing Balance"
                Globals.ThisAddIn.Application.Cells(1, 25).value = "Inward Quantity"
                Globals.ThisAddIn.Application.Cells(1, 26).value = "Outward Quantity"
                Globals.ThisAddIn.Application.Cells(1, 27).value = "Closing Value"
                Globals.ThisAddIn.Application.Cells(1, 28).value = "Inward Value"
                Globals.ThisAddIn.Application.Cells(1, 29).value = "Outward Value"
                Globals.ThisAddIn.Application.Cells(1, 30).value = "Closing Rate"
                Globals.ThisAddIn.Application.Cells(1, 31).value = "Last Sale Date"
                Globals.ThisAddIn.Application.Cells(1, 32).value = "Last Sale Party"
                Globals.ThisAddIn.Application.Cells(1, 33).value = "Last Sale Price"
                Globals.ThisAddIn.Application.Cells(1, 34).value = "Last Sale Quantity"
                Globals.ThisAddIn.Application.Cells(1, 35).value = "Last Purchase Date"
                Globals.ThisAddIn.Application.Cells(1, 36).value = "Last Purchase Party"
                Globals.ThisAddIn.Application.Cells(1, 37).value = "Last Purchase Price"
                Globals.ThisAddIn.Application.Cells(1, 38).value = "Last Purchase Cost"
                Globals.ThisAddIn.Application.Cells(1, 39).value = "Last Purchase Quantity"
                Globals.ThisAddIn.Application.Cells(1, 40).value = "Consumption"
                Globals.ThisAddIn.Application.Cells(1, 41).value = "This Year Balance"
                Globals.ThisAddIn.Application.Cells(1, 42).value = "Previous Year Balance"
                Globals.ThisAddIn.Application.Cells(1, 43).value = "This Quarter Balance"
                Globals.ThisAddIn.Application.Cells(1, 44).value = "Previous Quarter Balance"

                ' Colours the tab of the new sheet.
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop


                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft


                ' Selecting row 2 before setting FreezePanes freezes everything above it, so the
                ' header row stays visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                With Globals.ThisAddIn.Application.ActiveSheet
                    ' Only the header row is centred and bolded. The rest of the sheet stays top-
                    ' and left-aligned.
                    .Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    .Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                    .cells(1, 1).EntireRow.font.bold = True
                End With

                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()

                'select the heading for the numeric field and the column above it
                '(this is the repeating thing )

                Try
                    ' Right-aligns O:AE (columns 15 to 31), AG:AI (33 to 35) and AK:AR (37 to 44).
                    ' AF "Last Sale Party" and AJ "Last Purchase Party" are skipped, so the party
                    ' names stay left-aligned.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("O2:AE2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight


                    Globals.ThisAddIn.Application.ActiveSheet.Range("AG2:AI2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.Range("AK2:AR2").Select()
                    Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                    Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                Catch ex As Exception


                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("R:R").EntireColumn.Select()
                    ' Each Comma-style block has its own Try so that one failure doesn't skip the
                    ' rest. R is Opening Value, W is Opening Rate, and AA:AD runs from Closing
                    ' Value to Closing Rate.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"

                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("W:W").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("AA:AD").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    ' AG is Last Sale Price, AK is Last Purchase Price, AL is Last Purchase Cost,
                    ' and AN:AR runs from Consumption to Previous Quarter Balance.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("AG:AG").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("AK:AK").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("AL:AL").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("AN:AR").EntireColumn.Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                Catch ex As Exception

                End Try
                Try
                    Globals.ThisAddIn.Application.Range("A1").Select()
                    ' AutoFilter on A1 applies to the contiguous region around it, which is the
                    ' header row plus the imported data.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                Catch ex As Exception

                End Try
                Try
                    ' Both calls run after the headers are final, and any error from them is
                    ' ignored.
                    HormoniseColName()
                    HormoniseWorksheetName()
                Catch ex As Exception

                End Try

                Try
                    ' If the first five cells of row 2 are all empty, the query is treated as
                    ' having returned no rows.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        ' A1:XFD1048576 covers the whole worksheet grid, so the header row is
                        ' cleared as well and only the message remains.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns().Autofit()
                    End If
                Catch ex As Exception

                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                ' Restores alerts on the normal path.
                Globals.ThisAddIn.Application.DisplayAlerts = True
            Catch ex As Exception
                ' On a formatting error the progress bar is stopped and alerts are restored
                ' without showing a message, and execution then continues to the EndProgressBar
                ' call below.
                EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True


            End Try


            EndProgressBar()

        Catch ex As Exception

            EndProgressBar()
            ' Catches anything that escapes the inner blocks, such as a failed Refresh, and shows
            ' the exception text.
            MessageBox.Show("Unable to import Excise Item List. " & ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub


End Class
