' Pulls the stock item master list from an ODBC data source through ADO and lays it out as a
' formatted worksheet in the active Excel workbook. The SELECT field list is either a fixed
' 46-field list or the user's chosen fields in TCAAT_DisplayFldList7. The recordset is fed into a
' QueryTable on a newly added sheet, and the header row is then cleaned, renamed and frozen.
' Column blocks are aligned and formatted before shared helpers rename and sort the sheet. Every
' later step assumes the new sheet stays active, and most failures are swallowed.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO.Directory
Imports System.Xml.XPath
Imports System.Xml.Schema
Imports PRISAREX_PF
Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs an open active workbook. It exits early, with a message, only when no display fields
    ''' are chosen or when the connection or query cannot be opened. Any other error is caught by
    ''' the nested Try blocks, so callers never see an exception.
    ''' </summary>
    Sub Inventory_StackItems()
        Try
            Try
REDO:
                Dim QryStr As String = Nothing
                Dim Object_Type As String = Nothing
                Dim i As Integer
                ' The default list asks for 46 fields, some renamed with "as [..]". The header
                ' labels written later in columns 1 to 46 follow this exact order, so both must
                ' change together.
                If Rb_Default.Checked = True Then
                    QryStr = "$Name,$Parent,$Category,$BaseUnits,$OpeningBalance,$BasicValue,$BasicQty,$ReorderBase,$MinimumOrderBase,$OpeningRate,$_InwardQuantity,$_OutwardQuantity,$_ClosingBalance,$OpeningValue,$_InwardValue,$_OutwardValue,$_ClosingValue,$_ClosingRate,$_LastSaleDate,$_LastSaleParty,$_LastSalePrice,$_LastSaleQty,$_LastPurcDate,$_LastPurcParty,$_LastPurcPrice,$_LastPurcCost,$_LastPurcQty,$_Consumption,$_ThisYearBalance,$_PrevYearBalance,$_ThisQuarterBalance,$_PrevQuarterBalance,$$Alias,$GSTApplicable as [GSTApplicable],$GSTTypeofSupply as [GSTTypeofSupply],$_HSNDescription as [HSNDescription], $_HSNCode as [HSNCode], $_IntegratedTax as [IGST], $_CentralTax as [CGST], $_StateTax as [SGST], $_Cess as [Cess], $TypeOfUpdateActivity, $ObjectUpdateAction, $IsDeleted, $IsSecurityOnWhenEntered, $UpdatedDateTime"
                ElseIf Rb_Display_Flds.Checked = True Then
                    ' QryStr starts as Nothing, and concatenating a string onto Nothing yields
                    ' just that string. If the list is empty, QryStr stays Nothing and the load
                    ' stops with a message to the user.
                    For j = 0 To TCAAT_DisplayFldList7.Count - 1
                        QryStr = QryStr & TCAAT_DisplayFldList7.Item(j).ToString() & ","
                    Next
                    If QryStr Is Nothing Then
                        EndProgressBar()
                        Globals.ThisAddIn.Application.ScreenUpdating = True
                        MessageBox.Show("No display fields are selected. Please select fields to display.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                    ' Removes the trailing separator left by the loop, e.g. "$Name,$Parent,"
                    ' becomes "$Name,$Parent".
                    QryStr = QryStr.TrimEnd(",")
                End If
                ' Used as the table name in the query, giving e.g. "Select $Name,$Parent from
                ' StockItem ".
                Object_Type = "StockItem"
                processThread.Show("Loading Stock Item List Results...Please Wait")
                Dim cn As Object = Nothing
                Dim rst As Object = Nothing
                Try
                    ' ODBC data sources are registered per bitness, and a process can only load a
                    ' driver of its own bitness. A 4-byte pointer means a 32-bit process and picks
                    ' the 32-bit DSN; an 8-byte pointer picks the 64-bit one.
                    If IntPtr.Size = 4 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC_9000;")
                    ElseIf IntPtr.Size = 8 Then
                        cn = CreateObject("ADODB.Connection")
                        cn.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' Any failure to open the connection ends the load here. The progress display
                    ' is stopped and screen updating is turned back on before the message, so the
                    ' user is not left with a frozen Excel window.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    ' Failures from HttpReplace are ignored so the load goes on. It runs after
                    ' connecting, after the query opens, and again before the sheet is built.
                    HttpReplace()
                Catch ex As Exception
                End Try
                i = 1
                Try
                    rst = CreateObject("ADODB.Recordset")
                    With rst
                        ' 3 is the ADO client-side cursor location, so the rows are fetched into
                        ' the recordset rather than read through a server cursor.
                        .CursorLocation = 3
                    End With
                    ' Cursor type 1 is a keyset cursor and lock type 3 is optimistic locking. If
                    ' the query fails, for example because a chosen field is unknown, the open
                    ' connection is closed and the same message as a failed connection is shown.
                    rst.Open("Select " & QryStr & " from  " & Object_Type & " ", cn, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try
                Catch ex As Exception
                    cn.Close()
                    EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try
                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                ' GFName and CurrentSheetName are variables declared outside this method and are
                ' set here for use by other code.
                GFName = "Stock Item List"
                ' The added sheet becomes the active sheet, and every ActiveSheet reference below
                ' relies on it staying active.
                Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()
                Dim pt As Microsoft.Office.Interop.Excel.QueryTable
                Try
                    ' Excel rejects a sheet name that already exists. The fallback then appends
                    ' the current millisecond, e.g. "Mst_StockItemDetails_457", which stays within
                    ' Excel's 31-character limit.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StockItemDetails"
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Catch ex As Exception
                    Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_StockItemDetails" & "_" & Now.Millisecond
                    CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                End Try
                Try
                    Delimiters()
                Catch ex As Exception
                End Try
                Try
                    ' A QueryTable can take an ADO recordset as its connection. Refresh writes the
                    ' field names into row 1 and the rows below them, starting at A1 of the new
                    ' sheet.
                    pt = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=rst, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    cDs = New System.Data.DataSet
                    pt.Refresh()
                Finally
                    Try
                        rst.Close()
                    Catch ex As Exception
                    End Try
                    cn.Close()
                    cn = Nothing
                End Try
                Try
                    ' Turns off Excel prompts while the sheet is reshaped below.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' Selects the header row from A1 to the last filled cell before the first
                    ' blank header. The Replace then strips every "$" inside those cells, e.g.
                    ' "$$Alias" becomes "Alias" and "$Name" becomes "Name". In custom-field mode
                    ' this stripped field name is the final header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Microsoft.Office.Interop.Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Microsoft.Office.Interop.Excel.XlLookAt.xlPart, SearchOrder:=Microsoft.Office.Interop.Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    ' Friendly labels are only written for the default layout, because chosen
                    ' fields can come in any order and count.
                    If Rb_Default.Checked = True Then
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
                        Globals.ThisAddIn.Application.Cells(1, 34).value = "GSTApplicable"
                        Globals.ThisAddIn.Application.Cells(1, 35).value = "GSTTypeofSupply"
                        Globals.ThisAddIn.Application.Cells(1, 36).value = "HSNDescription"
                        Globals.ThisAddIn.Application.Cells(1, 37).value = "HSNCode"
                        Globals.ThisAddIn.Application.Cells(1, 38).value = "IGST"
                        Globals.ThisAddIn.Application.Cells(1, 39).value = "CGST"
                        Globals.ThisAddIn.Application.Cells(1, 40).value = "SGST"
                        Globals.ThisAddIn.Application.Cells(1, 41).value = "Cess"
                        Globals.ThisAddIn.Application.Cells(1, 42).value = "TypeOfUpdateActivity"
                        Globals.ThisAddIn.Application.Cells(1, 43).value = "ObjectUpdateAction"
                        Globals.ThisAddIn.Application.Cells(1, 44).value = "Deleted"
                        Globals.ThisAddIn.Application.Cells(1, 45).value = "SecurityOnWhenEntered"
                        Globals.ThisAddIn.Application.Cells(1, 46).value = "UpdatedDateTime"
                    End If
                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4
                    ' Columns are autofitted again after the header row turns bold, since bold
                    ' text can need wider columns.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                    ' Selecting row 2 before freezing panes keeps row 1 fixed while the data
                    ' scrolls.
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit()
                    ' If any unguarded step in this block throws, every step after it is skipped,
                    ' including the empty-result check and sorting. The letters here match the
                    ' default layout: E to S are columns 5 to 19 (Opening Balance to Last Sale
                    ' Date), U to W are 21 to 23, and Y to AF are 25 to 32 (Last Purchase Price to
                    ' Previous Quarter Balance).
                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Range("E2:S2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("U2:W2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.Range("Y2:AF2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        Try
                            ' Column R is column 18, Closing Rate in the default layout.
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("R").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("Y:AF").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try
                        ' AG to AK are columns 33 to 37 (Alias to HSNCode), text fields that stay
                        ' left-aligned. AL to AO are columns 38 to 41 (IGST, CGST, SGST and Cess),
                        ' right-aligned and given the Comma style.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("AG2:AK2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
                        Globals.ThisAddIn.Application.ActiveSheet.Range("AL2:AO2").Select()
                        Globals.ThisAddIn.Application.Selection.EntireColumn.Select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight

                        Try
                            Globals.ThisAddIn.Application.ActiveSheet.Columns("AL:AO").EntireColumn.Select
                            Globals.ThisAddIn.Application.Selection.Style = "Comma"
                        Catch ex As Exception

                        End Try

                        Try
                            Globals.ThisAddIn.Application.Range("A1").Select()
                            ' AutoFilter on A1 applies to the contiguous block around it, which is
                            ' the header row and the loaded rows.
                            Globals.ThisAddIn.Application.Selection.AutoFilter
                        Catch ex As Exception

                        End Try

                        Try
                            ' Errors from these two helpers are ignored, so a failure in them
                            ' never stops the empty-result check or the sort.
                            HormoniseColName
                            HormoniseWorksheetName
                        Catch ex As Exception

                        End Try

                        Try
                            ' The result counts as empty when the first five cells of row 2 are
                            ' all blank. The sheet is then cleared and left with a single message
                            ' cell instead of a bare header row.
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value Is Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value Is Nothing Then
                                ' A1:XFD1048576 is the full grid of a modern worksheet: 16384
                                ' columns by 1048576 rows.
                                Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select
                                Globals.ThisAddIn.Application.Selection.ClearContents
                                Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                                Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                            End If
                        Catch ex As Exception

                        End Try

                        Try
                            ' Sorting runs last, after the empty-result check, so an empty sheet
                            ' holds only the message when Sorting_Data is reached.
                            Call Sorting_Data()

                        Catch ex As Exception

                        End Try
                        ' Leaves the cursor at the top-left of the finished sheet.
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()

                    Catch ex As Exception
                    End Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' Reached when Refresh or an unguarded formatting step fails. The progress
                    ' display is stopped and Excel prompts are turned back on.
                    EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try
            Catch ex As Exception
                ' Catches anything the inner handlers let through, so the progress display is
                ' stopped even on an unexpected error.
                EndProgressBar()
            End Try
        Catch ex As Exception
        End Try

    End Sub
End Class
