' Reads item configuration fields from an ODBC data source through late-bound ADODB objects and
' writes them into a new Excel worksheet of the host add-in. Inventory_ItemMovementAnalysis builds
' a field list from the form's radio buttons and opens a connection whose DSN depends on process
' bitness. It runs a SELECT into a client-side recordset and hands that recordset to an Excel
' QueryTable. After both ADO objects are closed it reformats the sheet: header cleanup, Yes/No
' text in two flag columns, alignment, a frozen header row, an autofilter, and a "No Records
' Found" placeholder when the result is empty. Every stage is wrapped in Try blocks, so no
' exception leaves the method.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Management
Imports System.ComponentModel
Imports adv_RegistryEntry
Imports Newtonsoft.Json
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub Inventory_ItemMovementAnalysis()
        Try
            Try

                Dim SqlFld As String = Nothing
                Dim SqlWhere As String = Nothing
                Dim TableName As String = Nothing

                ' The aliased list is used when neither radio button is checked, and the bracketed
                ' aliases then become the column headers directly.
                SqlFld = "$Name,$PriceLevel as [Price Level],$Parent,$Category,$CostingMethod as [Costing Method],$ValuationMethod as [Valuation Method],$BaseUnits as [Basic Units],$AdditionalUnits as [Additional Units],$ExciseItemClassification as [Excise Item Classification],$ReOrderPeriod as [Re Order Period],$MinOrderPeriod as [Min Order Period],$ReOrderAsHigher as [Re Order As Higher],$MinOrderAsHigher as [Min Order as Higher],$ReOrderPeriodLength as [Re Order Period Length],$MinOrderPeriodLength as [Min Order Period Length],$MinOrderRoundLimit as [Min Order Round Limit],$$Alias as [Alias]"

                If Rb_Default.Checked = True Then
                    ' Default mode queries the same 17 fields without aliases, and their headers
                    ' are overwritten later with fixed labels in the same order, so this list and
                    ' those labels must stay aligned column for column.
                    SqlFld = "$Name,$PriceLevel,$Parent,$Category,$CostingMethod,$ValuationMethod,$BaseUnits,$AdditionalUnits,$ExciseItemClassification,$ReOrderPeriod,$MinOrderPeriod,$ReOrderAsHigher,$MinOrderAsHigher,$ReOrderPeriodLength,$MinOrderPeriodLength,$MinOrderRoundLimit,$$Alias as [Alias]"
                ElseIf Rb_Display_Flds.Checked = True Then
                    ' Each entry is appended through ToString followed by a comma, and TrimEnd
                    ' drops the final comma; for example, entries "$Name" and "$Parent" add
                    ' "$Name,$Parent," and the string then ends in "$Parent".
                    For k As Integer = 0 To TCAAT_DisplayFldList8.Count - 1
                        SqlFld = SqlFld + TCAAT_DisplayFldList8(k).ToString + ","
                    Next
                    SqlFld = SqlFld.TrimEnd(",")
                End If

                ' Source table for the SELECT built below; every field in SqlFld must be a column
                ' of it.
                TableName = "ItemMovementAnalysis"
                ' Shown before connecting; each failure path below calls EndProgressBar to take it
                ' down.
                WINCER_PF.processThread.Show("Loading Item Configuration Results...Please Wait")
                ' Declared as Object so ADODB can be created through CreateObject and its members
                ' resolved at run time without a compile-time reference.
                Dim tally_app_v As Object = Nothing
                Dim adoRecSet As Object = Nothing

                Try
                    ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one, and an ODBC
                    ' driver must match the bitness of the process that loads it, so the DSN is
                    ' chosen to match.
                    If IntPtr.Size = 4 Then ' 32 bit
                        tally_app_v = CreateObject("ADODB.Connection")
                        tally_app_v.Open("DSN=TallyODBC_9000;")

                    ElseIf IntPtr.Size = 8 Then ' 64 bit
                        tally_app_v = CreateObject("ADODB.Connection")

                        tally_app_v.Open("DSN=TallyODBC64_9000;")
                    End If
                Catch ex As Exception
                    ' A failed Open is reported as the data source not being open: progress ends,
                    ' Excel screen updating is restored, and the method returns before any sheet
                    ' is created.
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End Try

                Try
                    ' HttpReplace is called around each data-source step with any exception
                    ' discarded, so a failure there does not stop the export.
                    HttpReplace()
                Catch ex As Exception
                End Try

                Dim progress As Integer = 1

                Try
                    ' CursorLocation 3 is adUseClient, and Open uses CursorType 1 (adOpenKeyset)
                    ' and LockType 3 (adLockOptimistic), so the rows are fetched into a
                    ' client-side cursor.
                    adoRecSet = CreateObject("ADODB.Recordset")
                    adoRecSet.CursorLocation = 3
                    ' With the default list this becomes "Select $Name,$PriceLevel,... from
                    ' ItemMovementAnalysis ".
                    adoRecSet.Open(String.Concat("Select ", SqlFld, " from  ", TableName, " "), tally_app_v, 1, 3)
                    Try
                        HttpReplace()
                    Catch ex As Exception
                    End Try

                Catch ex As Exception
                    ' On query failure the connection opened above is closed here, because the
                    ' Finally that closes it later is not yet in scope.
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    MessageBox.Show("Tally is not opened. Please Open Tally and select Company.", "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    tally_app_v.Close()
                    tally_app_v = Nothing
                    Exit Sub
                End Try

                Try
                    HttpReplace()
                Catch ex As Exception
                End Try
                Try
                    ' GFName and CurrentSheetName are form-level state set here for use by other
                    ' members.
                    GFName = "Item Configuration"
                    ' Sheets.Add inserts a new sheet and activates it, which is why every later
                    ' step addresses ActiveSheet.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Sheets.Add()

                    Try
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Item_Configuration"
                        CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    Catch ex As Exception
                        ' Renaming throws when the name is already taken, as on a second run. The
                        ' fallback appends the current millisecond, giving names like
                        ' Mst_Item_Configuration_437.
                        Globals.ThisAddIn.Application.ActiveSheet.Name = "Mst_Item_Configuration" & "_" & Now.Millisecond
                        CurrentSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    End Try

                    Try
                        Delimiters()
                    Catch ex As Exception
                    End Try

                    ' The QueryTable is bound to the still-open recordset with its top-left cell
                    ' at A1. Refresh then copies the field names and rows into the sheet, which is
                    ' why the recordset must not be closed before this point.
                    Dim qt As Excel.QueryTable = Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).QueryTables.Add(Connection:=adoRecSet, Destination:=Globals.ThisAddIn.Application.Worksheets(Globals.ThisAddIn.Application.ActiveSheet.index).Range("A1"))
                    qt.Refresh()
                Finally
                    ' Runs whether or not the sheet steps succeed and releases both ADO objects;
                    ' the cells already hold the data, so the formatting below does not need them.
                    adoRecSet.Close()
                    adoRecSet = Nothing
                    '01/04/2020
                    tally_app_v.Close()
                    tally_app_v = Nothing
                End Try

                Try

                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Globals.ThisAddIn.Application.Cells(1, 1).select()
                    ' From A1, End(xlToRight) extends the selection across the contiguous header
                    ' cells only, so the "$" replacement strips field-name prefixes in row 1
                    ' without touching data; "$Parent" becomes "Parent".
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlToRight)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="$", Replacement:="", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    If Rb_Default.Checked = True Then
                        ' Fixed labels for columns 1 to 17, in the same order as the default field
                        ' list.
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
                    End If


                    ' Column 12 is Re Order As Higher in the default order; End(xlDown) from row 2
                    ' selects the contiguous data below the header.
                    Globals.ThisAddIn.Application.Cells(2, 12).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    ' "-1" must be replaced before "1": with partial matching, replacing "1" first
                    ' would leave "-Yes".
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    ' Same translation for column 13, which is Min Order as Higher in the default
                    ' order.
                    Globals.ThisAddIn.Application.Cells(2, 13).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(Excel.XlDirection.xlDown)).Select()
                    Globals.ThisAddIn.Application.Selection.Replace(What:="-1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="1", Replacement:="Yes", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                    Globals.ThisAddIn.Application.Selection.Replace(What:="0", Replacement:="No", LookAt:=Excel.XlLookAt.xlPart, SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                    Globals.ThisAddIn.Application.ActiveSheet.Tab.ColorIndex = 4


                    ' Column width auto adjustment
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit

                    ' Align the used range top and left
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.VerticalAlignment = Excel.XlVAlign.xlVAlignTop
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    'First column make Left alignment
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("A").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

                    'Freeze The Panes
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(2).Select()
                    ' With row 2 selected, FreezePanes keeps row 1 visible while scrolling.
                    Globals.ThisAddIn.Application.ActiveSheet.Application.ActiveWindow.FreezePanes = True

                    'Select Cell A1
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Entirerow.VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                    Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).EntireRow.HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter

                    'Make First Row Bold
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).EntireRow.font.bold = True

                    ' A second autofit runs after the header row is bolded, because bold text can
                    ' need wider columns.
                    Globals.ThisAddIn.Application.ActiveSheet.columns.autofit


                    Try
                        ' N:P are columns 14 to 16, the two period-length fields and the round
                        ' limit in the default order. Those whole columns are right-aligned, and
                        ' any error is ignored.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("N2:P2").Select()
                        Globals.ThisAddIn.Application.Selection.entirecolumn.select()
                        Globals.ThisAddIn.Application.Selection.HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
                        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Catch ex As Exception

                    End Try

                    Try
                        '01/04/2020

                        Globals.ThisAddIn.Application.Range("A1").Select()
                        ' AutoFilter applied from A1 puts filter buttons on the header row of the
                        ' contiguous data region.
                        Globals.ThisAddIn.Application.Selection.AutoFilter()

                    Catch ex As Exception

                    End Try

                    'Rename The Sheet
                    Try
                        ' Runs after data and headers are final; any failure is ignored, so the
                        ' sheet is kept as built.
                        HormoniseColName()
                        HormoniseWorksheetName()
                    Catch ex As Exception

                    End Try

                    'Find No Record in the Excel 
                    Try
                        ' The result counts as empty when the first five cells of row 2 are all
                        ' empty. In that case the whole grid (A1:XFD1048576 is every cell of a
                        ' worksheet) is cleared and only a message is left in A1.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 3).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 4).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 5).Value = Nothing Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
                            Globals.ThisAddIn.Application.Selection.ClearContents
                            Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).Value = "No Records Found"
                            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit
                        End If
                    Catch ex As Exception
                    End Try

                    ''02/04/2020
                    'Sort the data

                    Try
                        ' Sorting runs last, after the empty-result check, and its failures are
                        ' ignored.
                        Sorting_Data()
                    Catch ex As Exception

                    End Try
                    Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select()
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                Catch ex As Exception
                    ' A failure while building the sheet ends the progress display and turns Excel
                    ' alerts back on; rows already written stay in the sheet.
                    Call EndProgressBar()
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                End Try

            Catch ex As Exception
                ' Outer catch for anything not handled above; it only ends the progress display.
                Call EndProgressBar()
            End Try
        Catch ex As Exception
        End Try
        ''eCAAT-756

    End Sub

End Class
