' Copies the stock item master list from a Tally ODBC data source into a new Excel worksheet and
' formats it as a report. The method opens an ADODB connection and runs a SELECT over the listed
' fields of the ListofStockItems collection. It binds the recordset to a QueryTable on a freshly
' added sheet, refreshes it so the rows land from A1, then cleans the headers, formats the sheet
' and freezes the header row. The progress bar started at the top is ended before every return,
' including each failure path.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

#Region "List of Stock Items"
    ''' <summary>
    ''' Sets the form-level GFName and CurrentSheetName for the sheet it creates, and resets cDs to
    ''' a new empty DataSet.
    ''' </summary>
    Public Sub Inventory_ListOfStockItems()
        Dim cConn As Object = Nothing
        Dim Recordset As Object = Nothing
        Try
            Dim sGFQuery As String = Nothing
            Dim TallySubType As String = Nothing
            ' The order of this field list is the column order of the sheet; each header arrives
            ' with its "$" prefix, which is stripped after the refresh.
            sGFQuery = "$Name,$PriceLevel,$Parent,$Category,$TaxClassificationName,$CostingMethod,$ValuationMethod," _
                        & "$BaseUnits,$AdditionalUnits, $ExciseItemClassification,$ReOrderPeriod,$MinOrderPeriod,$OpeningBalance," _
                        & "$OpeningValue,$BasicValue,$BasicQty,$ReorderBase,$MinimumOrderBase,$OpeningRate,$_ClosingBalance,$_InwardQuantity,$_OutwardQuantity,$_ClosingValue," _
                        & "$_InwardValue,$_OutwardValue,$_ClosingRate,$_LastSaleDate,$_LastSaleParty,$_LastSalePrice,$_LastSaleQty," _
                        & "$_LastPurcDate,$_LastPurcParty,$_LastPurcPrice,$_LastPurcCost,$_LastPurcQty,$_Consumption,$_ThisYearBalance," _
                        & "$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance"
            TallySubType = "ListofStockItems"
            GlobalVariable1.STartProgressBar()
            Dim queryTable As Excel.QueryTable
            Try
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, so the DSN follows
                ' the process bitness; with any other size cConn stays Nothing and the failure
                ' surfaces at Recordset.Open.
                If IntPtr.Size = 4 Then
                    ' 32-bit.
                    cConn = CreateObject("ADODB.Connection")
                    cConn.Open("DSN=TallyODBC_9000;")
                ElseIf IntPtr.Size = 8 Then
                    ' 64-bit.
                    cConn = CreateObject("ADODB.Connection")
                    cConn.Open("DSN=TallyODBC64_9000;")
                End If
            Catch ex As Exception
                ' Any failure to open the connection is reported as Tally not running; screen
                ' updating is restored before leaving.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Dim cRs As Integer = 1
            Try
                Recordset = CreateObject("ADODB.Recordset")
                ' 3 selects a client-side cursor; the 1 and 3 passed to Open are the keyset cursor
                ' type and the optimistic lock type.
                Recordset.CursorLocation = 3
                Recordset.Open("Select " & sGFQuery & " from  " & TallySubType & " ", cConn, 1, 3)
                Try
                    GlobalVariable1.HttpReplace()
                Catch ex As Exception
                End Try
            Catch ex As Exception
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.ScreenUpdating = True
                ' The connection opened above is closed here so a failed query does not leave it
                ' open.
                If cConn IsNot Nothing Then cConn.Close()
                MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End Try
            Try
                GlobalVariable1.HttpReplace()
            Catch ex As Exception

            End Try
            GFName = "List of Stock Items"
            ' Sheets.Add makes the new sheet active, so every later ActiveSheet reference means
            ' this sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
            Try
                ' Renaming throws when the workbook already has this name; the fallback appends
                ' the current millisecond (0 to 999), for example "Mst_ListofStockItems_437", and
                ' a second clash reaches the outer handler.
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ListofStockItems"
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            Catch ex As Exception
                Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_ListofStockItems_" & Now.Millisecond
                CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
            End Try
            Try
                GlobalVariable1.Delimiters()
            Catch ex As Exception
            End Try
            ' The QueryTable takes the open recordset as its source and writes to A1 of the active
            ' sheet, found through its index.
            queryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=Recordset, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
            cDs = New DataSet
            ' Refresh writes the header and rows into the sheet, and the connection is closed only
            ' after that.
            queryTable.Refresh()
            cConn.Close()
            cConn = Nothing
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Globals.ThisAddIn.Application.Cells(1, 1).select
                ' Selects from A1 rightward to the last contiguous filled cell, which is the
                ' header row, so the replace touches only headers; xlPart turns "$Name" into
                ' "Name" and "$_ClosingRate" into "_ClosingRate".
                Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
                ' Row 2 is selected before FreezePanes so the panes freeze above it, keeping the
                ' header row visible while scrolling.
                Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                Globals.ThisAddIn.Application.ActiveSheet.columns.autofit
                Try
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
                    ' A blank first data row in columns A to E is treated as an empty result; the
                    ' whole grid (A1:XFD1048576) is cleared and replaced by a single message.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                        Globals.ThisAddIn.Application.Selection.ClearContents()
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                        Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                    End If
                Catch ex As Exception
                End Try
                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select
                Globals.ThisAddIn.Application.DisplayAlerts = False
            Catch ex As Exception
                ' A formatting failure ends the progress bar and restores alerts but does not
                ' return, so the line after this block ends the progress bar a second time.
                GlobalVariable1.EndProgressBar()
                Globals.ThisAddIn.Application.DisplayAlerts = True
            End Try
            GlobalVariable1.EndProgressBar()
        Catch ex As Exception
            GlobalVariable1.EndProgressBar()
            Try
                ' State 0 means closed, so only objects still open are closed; errors while
                ' closing are ignored so the message still appears.
                If Recordset IsNot Nothing AndAlso Recordset.State <> 0 Then Recordset.Close()
                If cConn IsNot Nothing AndAlso cConn.State <> 0 Then cConn.Close()
            Catch
            End Try
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region
End Class
