' Runs the export chosen on the form's tabs, branching on the selected tab's Name to the Input,
' Extract, Monthly, Inventory or Extract_Monthly work. Checked items from the checked list boxes
' are copied into form-level fields (ListOfLedgers, Monthly_ListOfLedgers, Selected_StockItem,
' Selected_Item) before the extraction routines are called, and those routines take no arguments.
' Each progress window opened with processThread.Show or STartProgressBar is paired with a
' GlobalVariable1.EndProgressBar call, inside a loop, after it, or in the common tail. On the
' Extract_Monthly tab the combined sheet can be turned into a columnar sheet: rows are filtered by
' fill colour to collect names, and 13-row blocks are then transposed into month columns, with
' optional sparklines and charts added afterwards. Excel alerts and screen updating are switched
' off at the start and restored, and the form closed, at the end.
Imports WINCER_GRD.WINCER
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Windows
Imports WINCER_PF
Imports Newtonsoft.Json
Imports System.Net.Http
Imports WINCER_Tab.CustomTabControl
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Partial Public Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the export for whichever tab is selected, matched by its Name. Excel alerts and screen
    ''' updating are turned off here and turned back on in the common tail at the end.
    ''' </summary>
    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' Suppresses Excel prompts during the sheet inserts, deletes and pastes below.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' With screen updating off, the many Select, Copy and PasteSpecial steps below are not
        ' redrawn one by one. The normal end of the sub turns it back on.
        Globals.ThisAddIn.Application.ScreenUpdating = False

        ' Only the tab page's Name is compared, not its caption text. If no Name matches, no
        ' branch runs and the sub drops straight to the common tail, which closes the form.
        If TabControl1.SelectedTab.Name = "Input" Then
            ' The two Input checkboxes are independent. With both checked, transactions run before
            ' vouchers. With neither checked, nothing is exported but the form still closes.
            If Chk_InventoryTransactions.Checked = True Then
                InventoryTransaction()
            End If
            If Chk_InventoryVouchers.Checked = True Then
                InventoryVouchers()
            End If
        ElseIf TabControl1.SelectedTab.Name = "Extract" Then
            ' ListOfLedgers is a field, so it is cleared to keep a previous run's selection from
            ' carrying over. If no radio button below is checked, it stays empty and the checked
            ' extractions still run.
            ListOfLedgers.Clear()
            ' Only one source list is read. Checked items are added in their list order.
            If Rb_Group.Checked = True Then
                ' When nothing is checked, the count is 0 and the upper bound is -1, so the loop
                ' body never runs and ListOfLedgers stays empty.
                Dim i As Integer = Chk_Grpledger.CheckedItems.Count - 1
                For indx As Integer = 0 To i
                    ' Each checked item is stored as its ToString text, in the order CheckedItems
                    ' returns it.
                    ListOfLedgers.Add(Chk_Grpledger.CheckedItems(indx).ToString)
                Next
            ElseIf Rb_Ledger.Checked = True Then
                ' Same collection loop as the group list, reading the individually selected
                ' ledgers instead.
                Dim i As Integer = Chk_SelectLedger.CheckedItems.Count - 1
                For indx As Integer = 0 To i
                    ListOfLedgers.Add(Chk_SelectLedger.CheckedItems(indx).ToString)
                Next
            ElseIf Rb_Containing.Checked = True Then
                ' Duplicate texts in the list are added as they are. Nothing here removes them.
                Dim i As Integer = Chk_Containing.CheckedItems.Count - 1
                For indx As Integer = 0 To i
                    ListOfLedgers.Add(Chk_Containing.CheckedItems(indx).ToString)
                Next
            End If
            ' The three extractions run in this fixed order, after ListOfLedgers is filled, so
            ' every checked one sees the same selection.
            If Chk_Ext_InventoryTransactions.Checked = True Then
                Extract_InventoryTransaction()
            End If
            If Chk_Ext_InventoryVouchers.Checked = True Then
                Extract_InventoryVouchers()
            End If
            If Chk_Ext_InventoryLedgers.Checked = True Then
                Extract_InventoryLedgers()
            End If
        ElseIf TabControl1.SelectedTab.Name = "Monthly" Then
            ' With none of the three filter options chosen, the whole monthly data set is
            ' exported. Otherwise only the ledgers checked in the matching list are used.
            If Rb_Group1.Checked = False And Rb_Ledger1.Checked = False And Rb_Mon_Contains.Checked = False Then
                ' The unfiltered case calls Monthly_InvTransaction. The filtered case below calls
                ' the separate routine Monthly_InventoryTransaction.
                Monthly_InvTransaction()
            Else
                ' Cleared for the same reason as ListOfLedgers: it is a field that outlives a
                ' single click.
                Monthly_ListOfLedgers.Clear()
                ' Only one source list is read. The options are tested in the order group, ledger,
                ' contains.
                If Rb_Group1.Checked = True Then
                    Dim i As Integer = Chk_Grpledger1.CheckedItems.Count - 1
                    For indx As Integer = 0 To i
                        Monthly_ListOfLedgers.Add(Chk_Grpledger1.CheckedItems(indx).ToString)
                    Next
                ElseIf Rb_Ledger1.Checked = True Then
                    Dim i As Integer = Chk_SelectLedger1.CheckedItems.Count - 1
                    For indx As Integer = 0 To i
                        Monthly_ListOfLedgers.Add(Chk_SelectLedger1.CheckedItems(indx).ToString)
                    Next
                ElseIf Rb_Mon_Contains.Checked = True Then
                    ' Chlb_Conledger1 is the list that supplies names for the Rb_Mon_Contains
                    ' option.
                    Dim i As Integer = Chlb_Conledger1.CheckedItems.Count - 1
                    For indx As Integer = 0 To i
                        Monthly_ListOfLedgers.Add(Chlb_Conledger1.CheckedItems(indx).ToString)
                    Next
                End If
                ' Called even when the chosen list has nothing checked. In that case
                ' Monthly_ListOfLedgers is empty.
                Monthly_InventoryTransaction()
            End If
        ElseIf TabControl1.SelectedTab.Name = "Inventory" Then
            ' Holds only the names processed in this click. Its count decides how many progress
            ' windows are ended after the loop.
            Dim selectedLedgers As New ArrayList
            ' Five options choose which checked list supplies the stock items, and all five run
            ' the same loop. If none is checked, selectedLedgers stays empty, but the combine step
            ' and the EndProgressBar calls below still run.
            If Rb_Inv_Category_New.Checked = True Then
                ' With nothing checked, the sub returns before any extraction or sheet combining.
                If Chlb_Inv_Category_New.CheckedItems.Count = 0 Then
                    ' Exit Sub here skips the common tail. DisplayAlerts and ScreenUpdating stay
                    ' off and the form stays open, so the user can change the selection and click
                    ' OK again.
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' An exception in any pass skips the remaining items. The catch ends one progress
                ' window and execution carries on to the combine step.
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_Inv_Category_New.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        ' InventoryTransactionTab_New takes no arguments. The item for each pass
                        ' is assigned to Selected_StockItem just before the call.
                        Selected_StockItem = Chlb_Inv_Category_New.CheckedItems(idx).ToString
                        selectedLedgers.Add(Selected_StockItem)
                        ' One progress window is shown per item. These windows are ended together
                        ' after the loop, one EndProgressBar per entry in selectedLedgers.
                        WINCER_PF.processThread.Show("Extracting """ & Selected_StockItem & """ Stock Item Transactions...Please wait.")
                        ' Each checked item is processed in list order, one call per item.
                        InventoryTransactionTab_New()
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
            ElseIf Rb_Inv_Group_New.Checked = True Then
                ' The group option follows the same check, loop and catch as the category option,
                ' including the same stock item message text.
                If Chlb_Inv_Groups_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_Inv_Groups_New.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_StockItem = Chlb_Inv_Groups_New.CheckedItems(idx).ToString
                        selectedLedgers.Add(Selected_StockItem)
                        WINCER_PF.processThread.Show("Extracting """ & Selected_StockItem & """ Stock Item Transactions...Please wait.")
                        ' One extraction and one progress window per checked group entry.
                        InventoryTransactionTab_New()
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
            ElseIf Rb_Inv_Parent_New.Checked = True Then
                ' The parent option uses the same empty-selection guard and early exit as the
                ' options above.
                If Chlb_Inv_Parent_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_Inv_Parent_New.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_StockItem = Chlb_Inv_Parent_New.CheckedItems(idx).ToString
                        selectedLedgers.Add(Selected_StockItem)
                        WINCER_PF.processThread.Show("Extracting """ & Selected_StockItem & """ Stock Item Transactions...Please wait.")
                        InventoryTransactionTab_New()
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
            ElseIf Rb_Inv_Contains_New.Checked = True Then
                ' The contains option uses the same guard and loop, reading Chlb_Inv_Contains_New.
                If Chlb_Inv_Contains_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_Inv_Contains_New.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_StockItem = Chlb_Inv_Contains_New.CheckedItems(idx).ToString
                        selectedLedgers.Add(Selected_StockItem)
                        WINCER_PF.processThread.Show("Extracting """ & Selected_StockItem & """ Stock Item Transactions...Please wait.")
                        InventoryTransactionTab_New()
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
            ElseIf Rb_Inv_StockItem_New.Checked = True Then
                ' The stock item option is the last one tested. If none of the five is checked,
                ' the item loops are skipped entirely.
                If Chlb_inv_StockItem_New.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_inv_StockItem_New.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_StockItem = Chlb_inv_StockItem_New.CheckedItems(idx).ToString
                        selectedLedgers.Add(Selected_StockItem)
                        WINCER_PF.processThread.Show("Extracting """ & Selected_StockItem & """ Stock Item Transactions...Please wait.")
                        InventoryTransactionTab_New()
                    Next
                Catch ex As Exception
                    GlobalVariable1.EndProgressBar()
                End Try
            End If
            ' Unless a separate sheet per ledger is wanted, the per-item sheets are merged into
            ' one. The merged sheet is then autofitted.
            If Chk_Ledgerwise_New.Checked = False Then
                ' Runs even when no item was processed in this click.
                CombineAllSheetIntoOne()
                ' AutoFit errors are swallowed so that the progress windows are still ended and
                ' the form is still closed.
                Try
                    ' Selecting every cell and autofitting sets each column's width to its
                    ' contents. Re-selecting A1 leaves a single-cell selection on the sheet.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
            End If

            ' selectedLedgers also counts an item whose pass threw, because the name is added
            ' before the call.
            Try
                ' One EndProgressBar for each progress window shown in the item loop.
                For idx As Integer = 0 To selectedLedgers.Count - 1
                    GlobalVariable1.EndProgressBar()
                Next
            Catch ex As Exception
            End Try
            ' This extra EndProgressBar runs even when no item was processed. The common tail at
            ' the end of the sub also runs after this branch.
            GlobalVariable1.EndProgressBar()
            ' The form closes here, but the sub keeps running into the common tail, which calls
            ' Close and restores both settings a second time.
            Me.Close()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        ElseIf TabControl1.SelectedTab.Name = "Extract_Monthly" Then
            ' Same five-option layout as the Inventory tab, but the current name goes into
            ' Selected_Item and no list of processed names is kept.
            If Rb_EM_Category.Checked = True Then
                If Chlb_EM_Category.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' An exception skips the remaining items. This catch ends no progress window, so
                ' the window shown for the failing item stays open until a later EndProgressBar
                ' call.
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_EM_Category.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_Item = Chlb_EM_Category.CheckedItems(idx).ToString
                        WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        ' Extract_Monthly_Reports is called with no arguments, right after
                        ' Selected_Item is set for this pass.
                        Extract_Monthly_Reports()
                        ' In this tab each item's progress window is ended inside the loop, not
                        ' after it.
                        GlobalVariable1.EndProgressBar()
                    Next
                Catch ex As Exception
                End Try
            ElseIf Rb_EM_Group.Checked = True Then
                ' The groups option follows the same pattern: guard, then one show, extract and
                ' end per checked entry.
                If Chlb_EM_Groups.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_EM_Groups.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_Item = Chlb_EM_Groups.CheckedItems(idx).ToString
                        WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        Extract_Monthly_Reports()
                        GlobalVariable1.EndProgressBar()
                    Next
                Catch ex As Exception
                End Try
            ElseIf Rb_EM_Parent.Checked = True Then
                ' Parent option, same guard and per-item progress handling.
                If Chlb_EM_Parent.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_EM_Parent.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_Item = Chlb_EM_Parent.CheckedItems(idx).ToString
                        WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        Extract_Monthly_Reports()
                        GlobalVariable1.EndProgressBar()
                    Next
                Catch ex As Exception
                End Try
            ElseIf Rb_EM_Contains.Checked = True Then
                ' Contains option, reading Chlb_EM_Containing.
                If Chlb_EM_Containing.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_EM_Containing.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_Item = Chlb_EM_Containing.CheckedItems(idx).ToString
                        WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        Extract_Monthly_Reports()
                        GlobalVariable1.EndProgressBar()
                    Next
                Catch ex As Exception
                End Try
            ElseIf Rb_EM_StockItem.Checked = True Then
                ' Stock item option. If no option at all is checked, no extraction runs, but the
                ' combine condition below is still evaluated.
                If Chlb_EM_StockItem.CheckedItems.Count = 0 Then
                    MessageBox.Show("Please select atleast one stockitem to perform this function", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Try
                    Dim intRowIndex As Integer
                    intRowIndex = Chlb_EM_StockItem.CheckedItems.Count - 1
                    For idx As Integer = 0 To intRowIndex
                        Selected_Item = Chlb_EM_StockItem.CheckedItems(idx).ToString
                        WINCER_PF.processThread.Show("Extracting """ & Selected_Item & """ Transactions...Please wait.")
                        Extract_Monthly_Reports()
                        GlobalVariable1.EndProgressBar()
                    Next
                Catch ex As Exception
                End Try
            End If
            ' This reduces to: combine when "separate ledger" is checked, or when either columnar
            ' option is chosen.
            If Chk_EM_SepLedger.Checked = True Or (Chk_EM_SepLedger.Checked = False And Rb_MonthlyColumnarCBQty.Checked = True) Or (Chk_EM_SepLedger.Checked = False And Rb_MonthlyColumnarCBValue.Checked = True) Then
                ' Every step below treats whichever sheet is active after this call as the
                ' combined sheet.
                CombineAllSheetIntoOne_EM()
                Dim ws_Name As String
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                Catch ex As Exception
                End Try
                ' Name of the combined sheet. It is the source that the columnar sheet below reads
                ' from, and the code switches back to it by this name.
                ws_Name = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Tested separately from the value option below. If both were checked, each would
                ' build its own sheet directly after the combined sheet.
                If Rb_MonthlyColumnarCBQty.Checked = True Then
                    ' The new sheet becomes active with A1 as its active cell. The header writes
                    ' below rely on that.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ws_Name))
                    ' Base name for the quantity sheet. ListOfSheetNames returns the name actually
                    ' applied.
                    Dim str As String = "Columnar_CBQty"
                    Dim sheetName As String
                    ' Base name for the sheet, passed to ListOfSheetNames.
                    sheetName = GlobalVariable1.ListOfSheetNames(str)
                    ' The rename must come before any Sheets(sheetName) lookup below, because
                    ' those lookups select the sheet by this name.
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
                    ' Writing plain text through FormulaR1C1 stores it as a constant in the active
                    ' cell, which is A1 on the new sheet.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LedegrName"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OpeningBalance"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                    ' Columns C to N hold the twelve months, April to March. Together with
                    ' OpeningBalance in B that makes 13 value columns, B:N.
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "April"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "May"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "June"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "July"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "August"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "September"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "October"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "November"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("K1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "December"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("L1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "January"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("M1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "February"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("N1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "March"
                    ' A1 is re-selected so that the xlToRight extension starts from the first
                    ' header.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Extends from A1 to the last filled header cell, A1:N1.
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    ' The header row is made bold.
                    With Globals.ThisAddIn.Application.Selection.Font
                        .Bold = True
                    End With
                    ' Header cells are centred horizontally and bottom-aligned, with no wrapping,
                    ' indent, rotation or merging.
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.Constants.xlCenter
                        .VerticalAlignment = Excel.Constants.xlBottom
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                    ' The header row gets a solid fill. The value branch applies the same
                    ' settings.
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlBoth
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .Color = 65535
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With
                    ' Columns are autofitted after the headers are written, before any data
                    ' arrives.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                    ' An error anywhere in the copy and transpose steps leaves the columnar sheet
                    ' as far as it got. Execution then goes on to the formatting below.
                    Try
                        Dim semiString As String = Nothing
                        Dim registryKey As RegistryKey
                        Try
                            ' CurVer under HKEY_CLASSES_ROOT\Excel.Application holds the ProgID
                            ' string compared below. If the key or value is missing, the exception
                            ' is caught and semiString stays Nothing, so the Else colour is used.
                            Using excelKey As RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False)
                                registryKey = excelKey.OpenSubKey("CurVer", False)
                                Using registryKey
                                    semiString = registryKey.GetValue("").ToString()
                                End Using
                            End Using
                        Catch ex As Exception
                        End Try
                        ' If(ws_Name, "") yields "" only when ws_Name is Nothing. ws_Name was set
                        ' above, so the combined sheet is selected by its name.
                        Globals.ThisAddIn.Application.Sheets(If(ws_Name, "")).Select()
                        Dim k, m As Integer
                        ' Row count of the combined sheet's used range. It bounds the filter
                        ' range, which covers columns A to K only.
                        m = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ' A1 is selected so that the argument-less AutoFilter acts on the block
                        ' around A1.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                        ' The filter keeps only rows whose column A fill matches this colour.
                        ' Which of the two colours is used depends on the ProgID read above.
                        If semiString = "Excel.Application.14" Then
                            ' Field 1 is column A of the A:K range. Rows from 1 to m take part in
                            ' the colour filter.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$K$" & m & "").AutoFilter(Field:=1, Criteria1:=RGB(184, 204, 228), Operator:=XlAutoFilterOperator.xlFilterCellColor)
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$K$" & m & "").AutoFilter(Field:=1, Criteria1:=RGB(180, 198, 231), Operator:=XlAutoFilterOperator.xlFilterCellColor)
                        End If
                        ' Starting at A2 skips the header row.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        ' Copying a filtered range copies only the visible cells. This gives one
                        ' name per matching row, pasted as values from A2 down.
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                        ' Only the visible, filtered name cells are copied.
                        Globals.ThisAddIn.Application.Selection.Copy()
                        ' Switches to the new columnar sheet to receive the names.
                        Globals.ThisAddIn.Application.Sheets(If(sheetName, "")).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        ' Pasting values only means the names arrive without the combined sheet's
                        ' fill or formats.
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, _
                            SkipBlanks:=False, Transpose:=False)
                        ' Header row plus one row per pasted name, so j runs over every name row.
                        k = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        ' i is the row offset into the combined sheet, advanced by 13 on each
                        ' pass.
                        Dim i As Integer
                        i = 0
                        ' Worked example: j=2 with i=0 copies I2:I14 to B2:N2, then j=3 with i=13
                        ' copies I15:I27 to B3:N3. Each name row therefore takes the next 13-row
                        ' block, starting from row 2.
                        For j As Integer = 2 To k
                            Globals.ThisAddIn.Application.Sheets(If(ws_Name, "")).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                            ' Calling AutoFilter with no arguments toggles the filter. Either way
                            ' no colour criterion is left, so all rows are visible and the fixed
                            ' row offsets below read consecutive rows.
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                            ' Rows i+2 to i+14 are 13 cells, one for each of the destination
                            ' columns B to N.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("I" & i + 2 & ":I" & i + 14 & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            ' The columnar sheet is re-selected for each pass, because the copy
                            ' was taken from the combined sheet.
                            Globals.ThisAddIn.Application.Sheets(If(sheetName, "")).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & j & "").Select()
                            ' Transpose turns the 13 copied cells of one column into 13 cells of
                            ' one row.
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=Excel.Constants.xlNone, _
                                     SkipBlanks:=False, Transpose:=True)
                            ' Resetting the selection to A2 keeps the next pass from starting with
                            ' a transposed block still selected.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            ' Moves to the next 13-row block for the following name.
                            i = i + 13
                        Next
                    Catch ex As Exception
                    End Try
                    ' Only the month columns get the Comma style. OpeningBalance in B keeps the
                    ' format it was pasted with.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:N").Select()
                    ' Comma is applied through the workbook's named cell style, not through a
                    ' number format string.
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Goes back to the combined sheet to toggle its filter and autofit it.
                    Globals.ThisAddIn.Application.Sheets(If(ws_Name, "")).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' Toggles the filter on the combined sheet once more before autofitting it.
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    ' Autofits the combined sheet's columns.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The columnar sheet is left active. The sparkline, row-delete, column-delete
                    ' and sheet-name steps below all act on the active sheet.
                    Globals.ThisAddIn.Application.Sheets(If(sheetName, "")).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' The unit suffixes " Nos", " MT" and " Box" are stripped from B:N. Each
                    ' Replace has its own Try, so a failure on one still lets the others run.
                    ' Cells with any other unit text are left as they are.
                    If Chk_AddSparkline_CBQty.Checked = True Then
                        ' Alerts are switched off again before the replaces.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        ' The three Replace calls all act on this B:N selection.
                        Globals.ThisAddIn.Application.ActiveSheet.Columns("B:N").Select()
                        Try
                            With Globals.ThisAddIn.Application.Selection
                                ' xlPart removes the text wherever it appears inside a cell, and
                                ' MatchCase False means " nos" or " NOS" are removed too.
                                .Replace(What:=" Nos", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                         SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            End With
                        Catch ex As Exception
                        End Try
                        Try
                            With Globals.ThisAddIn.Application.Selection
                                .Replace(What:=" MT", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                         SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            End With
                        Catch ex As Exception
                        End Try
                        Try
                            With Globals.ThisAddIn.Application.Selection
                                .Replace(What:=" Box", Replacement:="", LookAt:=XlLookAt.xlPart, _
                                         SearchOrder:=XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                            End With
                        Catch ex As Exception
                        End Try
                        ' Re-selecting A1 clears the column selection before the sparkline step.
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        ' Both settings are set off again before the sparkline work.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Try
                            ' Own progress window for the sparkline step. It is ended after the
                            ' column deletes below.
                            WINCER_PF.processThread.Show("Adding Sparklines...Please wait...")
                            ' Called with the columnar sheet active and its unit text already
                            ' stripped.
                            Add_Sparklines_InvTrans()
                            Try
                                Dim rownum As Integer
                                rownum = 0
                                ' The row after the last filled cell in column A, found by going
                                ' up from the sheet's bottom row. Example: names in A2:A10 give
                                ' rownum 11.
                                rownum = Globals.ThisAddIn.Application.ActiveSheet.Cells(Globals.ThisAddIn.Application.ActiveSheet.Rows.Count, 1).End(XlDirection.xlUp).Row + 1
                                ' Selects the whole of that first row below the names.
                                Globals.ThisAddIn.Application.Rows("" & rownum & ":" & rownum & "").Select()
                                ' Extends the selection from rownum down to where End(xlDown)
                                ' stops in column A.
                                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                                ' With xlUp, any rows below the deleted block move up to close the
                                ' gap.
                                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                        ' An error in one delete skips the deletes after it, but EndProgressBar
                        ' still runs.
                        Try
                            ' Columns are deleted right to left, D, then C, then B. That way an
                            ' earlier delete does not shift the letters the later deletes refer
                            ' to.
                            If Chk_Monthly_WinLoss.Checked = False Then
                                ' Column D is kept only when Chk_Monthly_WinLoss is checked.
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete()
                            End If
                            ' Column C is kept only when Chk_Monthly_Columns is checked.
                            If Chk_Monthly_Columns.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                            End If
                            ' Column B is kept only when Chk_Monthly_Lines is checked.
                            If Chk_Monthly_Lines.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                            End If
                        Catch ex As Exception
                        End Try
                        ' Ends the "Adding Sparklines" window shown above.
                        GlobalVariable1.EndProgressBar()
                    End If
                    ' Starts a progress window that the common tail at the end of the sub ends.
                    GlobalVariable1.STartProgressBar()
                    ' Recorded while the columnar sheet is still active. Add_Chart4CBQty takes no
                    ' arguments.
                    ColumnarCBQty_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The quantity chart is added only when Chk_Chart4NettTrans is checked.
                    If Chk_Chart4NettTrans.Checked = True Then
                        Add_Chart4CBQty()
                    End If
                End If
                ' Mirrors the quantity branch. It differs in reading column K instead of I, in the
                ' sheet base name, and in its own sparkline and chart options.
                If Rb_MonthlyColumnarCBValue.Checked = True Then
                    ' Also inserted directly after the combined sheet. If the quantity sheet was
                    ' built too, this sheet lands between the two and pushes the quantity sheet
                    ' one place right.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add(After:=Globals.ThisAddIn.Application.ActiveWorkbook.Sheets(ws_Name))
                    Dim str As String = "Columnar_CBValue"
                    Dim sheetName As String
                    ' The base name is resolved through ListOfSheetNames, the same way as in the
                    ' quantity branch.
                    sheetName = GlobalVariable1.ListOfSheetNames(str)
                    Globals.ThisAddIn.Application.ActiveSheet.Name = sheetName
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "LedegrName"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("B1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "OpeningBalance"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("C1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "April"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("D1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "May"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("E1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "June"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("F1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "July"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("G1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "August"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("H1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "September"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("I1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "October"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("J1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "November"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("K1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "December"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("L1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "January"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("M1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "February"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("N1").Select()
                    Globals.ThisAddIn.Application.ActiveCell.FormulaR1C1 = "March"
                    ' A1 is re-selected so that the header range extends right from the first
                    ' column.
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
                    With Globals.ThisAddIn.Application.Selection.Font
                        .Bold = True
                    End With
                    With Globals.ThisAddIn.Application.Selection
                        .HorizontalAlignment = Excel.Constants.xlCenter
                        .VerticalAlignment = Excel.Constants.xlBottom
                        .WrapText = False
                        .Orientation = 0
                        .AddIndent = False
                        .IndentLevel = 0
                        .ShrinkToFit = False
                        .ReadingOrder = Excel.Constants.xlContext
                        .MergeCells = False
                    End With
                    With Globals.ThisAddIn.Application.Selection.Interior
                        .Pattern = Excel.Constants.xlBoth
                        .PatternColorIndex = Excel.Constants.xlAutomatic
                        .Color = 65535
                        .TintAndShade = 0
                        .PatternTintAndShade = 0
                    End With
                    ' Columns are autofitted after the headers are written.
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                    ' Same registry read, colour filter, name copy and block transposition as the
                    ' quantity branch. An error here likewise leaves the sheet partly filled.
                    Try
                        Dim semiString As String = Nothing
                        Dim registryKey As RegistryKey
                        Try
                            Using excelKey As RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application", False)
                                registryKey = excelKey.OpenSubKey("CurVer", False)
                                Using registryKey
                                    semiString = registryKey.GetValue("").ToString()
                                End Using
                            End Using
                        Catch ex As Exception
                        End Try
                        ' The combined sheet is selected by the name saved in ws_Name.
                        Globals.ThisAddIn.Application.Sheets(If(ws_Name, "")).Select()
                        Dim k, m As Integer
                        ' m bounds the A:K range used by the colour filter.
                        m = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                        Globals.ThisAddIn.Application.Selection.AutoFilter()
                        If semiString = "Excel.Application.14" Then
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$K$" & m & "").AutoFilter(Field:=1, Criteria1:=RGB(184, 204, 228), Operator:=XlAutoFilterOperator.xlFilterCellColor)
                        Else
                            Globals.ThisAddIn.Application.ActiveSheet.Range("$A$1:$K$" & m & "").AutoFilter(Field:=1, Criteria1:=RGB(180, 198, 231), Operator:=XlAutoFilterOperator.xlFilterCellColor)
                        End If
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                        Globals.ThisAddIn.Application.Selection.Copy()
                        Globals.ThisAddIn.Application.Sheets(If(sheetName, "")).Select()
                        Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                        Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteValues, Operation:=Excel.Constants.xlNone, _
                             SkipBlanks:=False, Transpose:=False)
                        ' Header row plus one row per pasted name.
                        k = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count
                        Dim i As Integer
                        i = 0
                        ' One pass per name row, each pulling the next 13 values from column K.
                        For j As Integer = 2 To k
                            Globals.ThisAddIn.Application.Sheets(If(ws_Name, "")).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                            Globals.ThisAddIn.Application.Selection.AutoFilter()
                            ' Same 13-row blocks as the quantity branch, read from column K.
                            ' Example: j=2 takes K2:K14 into B2:N2.
                            Globals.ThisAddIn.Application.ActiveSheet.Range("K" & i + 2 & ":K" & i + 14 & "").Select()
                            Globals.ThisAddIn.Application.Selection.Copy()
                            Globals.ThisAddIn.Application.Sheets(If(sheetName, "")).Select()
                            Globals.ThisAddIn.Application.ActiveSheet.Range("B" & j & "").Select()
                            Globals.ThisAddIn.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteAll, Operation:=Excel.Constants.xlNone, _
                                       SkipBlanks:=False, Transpose:=True)
                            Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                            i = i + 13
                        Next
                    Catch ex As Exception
                    End Try
                    ' As in the quantity branch, only the month columns C:N get the Comma style.
                    Globals.ThisAddIn.Application.ActiveSheet.Columns("C:N").Select()
                    Globals.ThisAddIn.Application.Selection.Style = "Comma"
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Sheets(If(ws_Name, "")).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    Globals.ThisAddIn.Application.Selection.AutoFilter()
                    Globals.ThisAddIn.Application.ActiveSheet.Columns.AutoFit()
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A2").Select()
                    ' The value sheet is left active for the sparkline and chart steps.
                    Globals.ThisAddIn.Application.Sheets(If(sheetName, "")).Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()
                    Globals.ThisAddIn.Application.ActiveSheet.Cells.EntireColumn.AutoFit
                    Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
                    ' Unlike the quantity branch, no unit suffixes are stripped before the
                    ' sparklines are added.
                    If Chk_AddSparkline_CBValue.Checked = True Then
                        ' Both settings are turned off again before the sparkline step.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Try
                            WINCER_PF.processThread.Show("Adding Sparklines...Please wait...")
                            Add_Sparklines_InvTrans()
                            Try
                                Dim rownum As Integer
                                rownum = 0
                                ' First empty row below the last name in column A. That row and
                                ' the rows End(xlDown) reaches below it are deleted.
                                rownum = Globals.ThisAddIn.Application.ActiveSheet.Cells(Globals.ThisAddIn.Application.ActiveSheet.Rows.Count, 1).End(XlDirection.xlUp).Row + 1
                                Globals.ThisAddIn.Application.Rows("" & rownum & ":" & rownum & "").Select()
                                Globals.ThisAddIn.Application.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlDown)).Select()
                                Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlUp)
                                Globals.ThisAddIn.Application.Range("A1").Select()
                            Catch ex As Exception
                            End Try
                        Catch ex As Exception
                        End Try
                        Try
                            ' Same column-delete rules and checkboxes as the quantity branch,
                            ' applied right to left.
                            If Chk_Monthly_WinLoss.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("D:D").Delete()
                            End If
                            If Chk_Monthly_Columns.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("C:C").Delete()
                            End If
                            If Chk_Monthly_Lines.Checked = False Then
                                Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Delete()
                            End If
                        Catch ex As Exception
                        End Try
                        ' Ends the sparkline progress window for the value sheet.
                        GlobalVariable1.EndProgressBar()
                    End If
                    ' Like the quantity branch, this window is left for the common tail to end.
                    GlobalVariable1.STartProgressBar()
                    ' Recorded while the columnar sheet is active, for Add_Chart4CBValue, which
                    ' takes no arguments.
                    ColumnarCBValue_ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' The value chart is added only when Chk_Chart4PercTrans is checked.
                    If Chk_Chart4PercTrans.Checked = True Then
                        Add_Chart4CBValue()
                    End If
                End If
            End If
        End If
        ' Common tail for every tab, including the Inventory tab, which has already closed the
        ' form and restored both settings.
        GlobalVariable1.EndProgressBar()
        ' For the Inventory tab, this is the second call to Close.
        Me.Close()
        ' An exception that escapes an unguarded call, such as one of the Input or Extract
        ' routines, leaves the sub before these settings are restored.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
End Class
