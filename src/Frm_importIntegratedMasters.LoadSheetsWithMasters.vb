' Scans the worksheets of the active Excel workbook for row-1 headings that mark master data, and
' turns what it finds into form state. That state is the option buttons and check boxes, the
' sheet-name lists sheetNamescontainingMasters and sheetNamescontainingMasters_Alter, the
' DictToArrangeSheets map and the chkl_ModulesMasters list. Each loader selects every sheet in
' turn so it can read ActiveSheet, and it turns DisplayAlerts and ScreenUpdating off during the
' scan and back on afterwards, leaving the first sheet active. load_Sheets_with_Masters sets the
' options from plain headings, load_Sheets_with_Masters_Alter does the same from "New ..."
' headings in column B, and Load_Sheets_With_Masters_CC_Or_BW reads the options already ticked to
' fill the module list.
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

#Region ":Public Procedures"

    ''' <summary>
    ''' Builds the module-master check list from the cost-centre, bill-wise and attendance options
    ''' already ticked; items come grouped as cost-centre sheets, then bill-wise, then attendance,
    ''' each group in workbook order.
    ''' </summary>
    Public Sub Load_Sheets_With_Masters_CC_Or_BW()

        ' Both are cleared first so that a repeated call rebuilds the list instead of appending to
        ' it.
        DictToArrangeSheets.Clear()
        chkl_ModulesMasters.Items.Clear()

        Try
            ' Alerts and redraw stay off for the scan; the early exits, the normal end and the
            ' error path below all turn them back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Dim listOfNamesOfSheetContainingCCs As New List(Of String)
            Dim listOfNamesOfSheetContainingBWs As New List(Of String)
            Dim listOfNamesOfSheetContainingAttenRel As New List(Of String)

            Dim intSheetCount As Integer = 1
            intSheetCount = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count

            Try
                For i = 1 To intSheetCount

                    ' Selecting makes sheet i the ActiveSheet, which every read below goes
                    ' through.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select()

                    Dim intMasterColCount As Integer = 1
                    intMasterColCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count()
                    Dim intMasterRowCount As Integer = 1
                    intMasterRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()
                    Dim sheetName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' Sheets whose names contain "_Altered" or "_Copy" are left out of the module
                    ' list.
                    If sheetName.Contains("_Altered") Then
                        Continue For
                    End If

                    If sheetName.Contains("_Copy") Then
                        Continue For
                    End If

                    ' A used range of one row holds only headings, so the sheet has no master rows
                    ' to import.
                    If intMasterRowCount > 1 Then
                        ' Every heading cell in row 1 is tested, and a sheet is added to a list
                        ' once per matching column, so a sheet with both "Cost Category Name" and
                        ' "Cost Centre Name" appears twice.
                        For n = 1 To intMasterColCount
                            If chk_CostCentres.Checked = True Then
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Cost Category Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Cost Centre Name" Then
                                    Try
                                        ' Keyed by heading, so only the first sheet found for each
                                        ' heading is kept: a second sheet with "Cost Centre Name"
                                        ' makes Add throw, the error is swallowed, and the entry
                                        ' still points at the first sheet.
                                        DictToArrangeSheets.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value, sheetName)
                                    Catch ex As Exception

                                    End Try
                                    listOfNamesOfSheetContainingCCs.Add(sheetName)
                                End If
                            End If

                            If chk_BillWise.Checked = True Then
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "IsBillWiseOn" Then
                                    Try
                                        ' Bill-wise sheets share the single key "Bill Wise Ledger
                                        ' Name", so only the first sheet with an "IsBillWiseOn"
                                        ' heading is recorded in the map.
                                        DictToArrangeSheets.Add("Bill Wise Ledger Name", sheetName)
                                    Catch ex As Exception

                                    End Try
                                    listOfNamesOfSheetContainingBWs.Add(sheetName)
                                End If
                            End If

                            If chk_Attendance.Checked = True Then
                                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Attendance Type Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, n).Value = "Employee Name" Then
                                    ' Attendance sheets go only into their list, never into
                                    ' DictToArrangeSheets.
                                    listOfNamesOfSheetContainingAttenRel.Add(sheetName)
                                End If
                            End If

                        Next
                    End If
                Next
            Catch ex As Exception

            End Try

            ' Any error during the scan ends it for the remaining sheets, but the lists gathered
            ' so far are still used here. When a ticked kind has no sheets, the user is told, the
            ' option is unticked and the method exits after restoring Excel; because the checks
            ' run in this order, a missing cost-centre sheet means no bill-wise or attendance
            ' items are listed either.
            If chk_CostCentres.Checked = True And listOfNamesOfSheetContainingCCs.Count() = 0 Then
                MessageBox.Show(Me, "Current workbook does not contain Cost Centre masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                chk_CostCentres.Checked = False
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            For i = 0 To listOfNamesOfSheetContainingCCs.Count() - 1
                chkl_ModulesMasters.Items.Add(listOfNamesOfSheetContainingCCs(i).ToString)
            Next

            If chk_BillWise.Checked = True And listOfNamesOfSheetContainingBWs.Count() = 0 Then
                MessageBox.Show(Me, "Current workbook does not contain Bill-Wise masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                chk_BillWise.Checked = False
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            For i = 0 To listOfNamesOfSheetContainingBWs.Count() - 1
                chkl_ModulesMasters.Items.Add(listOfNamesOfSheetContainingBWs(i).ToString)
            Next

            If chk_Attendance.Checked = True And listOfNamesOfSheetContainingAttenRel.Count() = 0 Then
                MessageBox.Show(Me, "Current workbook does not contain Attendance masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                chk_Attendance.Checked = False
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
                Globals.ThisAddIn.Application.DisplayAlerts = True
                Globals.ThisAddIn.Application.ScreenUpdating = True
                Exit Sub
            End If

            For i = 0 To listOfNamesOfSheetContainingAttenRel.Count() - 1
                chkl_ModulesMasters.Items.Add(listOfNamesOfSheetContainingAttenRel(i).ToString)
            Next

            ' Reached only when every ticked kind had at least one sheet; ticks the all-modules
            ' option.
            chk_AllModuleMasters.Checked = True
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            ' The error path restores the same Excel state as the normal end.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds sheetNamescontainingMasters_Alter from sheets whose B1 holds a "New ..." heading
    ''' and ticks the options for the kinds found.
    ''' </summary>
    Public Sub load_Sheets_with_Masters_Alter()

        ' The options are reset first so that only kinds present in the current workbook end up
        ' ticked.
        chkl_Masters.Items.Clear()
        sheetNamescontainingMasters_Alter.Clear()
        rb_Accounting.Checked = False
        rb_Inventories.Checked = False
        chk_CostCentres.Checked = False
        chk_Attendance.Checked = False

        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim intSheetCount As Integer = 1
            intSheetCount = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count

            For i = 1 To intSheetCount

                ' Unlike the other two loaders, this one does not skip sheets named with
                ' "_Altered" or "_Copy".
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select()

                Dim intMasterColCount As Integer = 1
                intMasterColCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count()
                Dim intMasterRowCount As Integer = 1
                intMasterRowCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count()

                If intMasterRowCount > 1 Then
                    ' An error while reading one sheet is swallowed here, so the scan moves on to
                    ' the next sheet.
                    Try
                        ' B1 holds a single value, so at most one of these four tests matches and
                        ' each sheet is added once; for example, B1 = "New Stock Item Name" adds
                        ' the sheet and ticks rb_Inventories only.
                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Group Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Ledger Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Voucher Type Name" Then
                            rb_Accounting.Checked = True
                            sheetNamescontainingMasters_Alter.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                        End If

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Unit Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Stock Group Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Stock Category Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Stock Item Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Godown Name" Then
                            sheetNamescontainingMasters_Alter.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            rb_Inventories.Checked = True
                        End If

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Cost Category Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Cost Centre Name" Then
                            sheetNamescontainingMasters_Alter.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            chk_CostCentres.Checked = True
                        End If

                        If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Attendance Type Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value = "New Employee Name" Then
                            sheetNamescontainingMasters_Alter.Add(Globals.ThisAddIn.Application.ActiveSheet.Name)
                            chk_Attendance.Checked = True
                        End If
                    Catch ex As Exception

                    End Try
                End If
            Next
            ' Returns to the first sheet and restores Excel settings; the outer catch does the
            ' same if the loop itself fails.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        Catch ex As Exception
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Lists in sheetNamescontainingMasters every sheet of the active workbook whose row 1 carries a
    ''' master heading (accounting, inventory, cost-centre, bill-wise or attendance, as the loaders
    ''' above look for) and ticks the options for the kinds found, which loads the check lists.
    ''' </summary>
    Public Sub load_Sheets_with_Masters()
        ' Cleared first so the list reflects only the current workbook.
        sheetNamescontainingMasters.Clear()
        ' Headings are matched exactly, case included, against these arrays; a column that matches
        ' none leaves the flags unchanged.
        Dim accHeads() As String = {"Group Name", "Ledger Name", "Voucher Type Name"}
        Dim invHeads() As String = {"Unit Name", "Stock Group Name", "Stock Category Name", "Stock Item Name", "Godown Name", "Symbol"}
        Dim ccHeads() As String = {"Cost Category Name", "Cost Centre Name"}
        Dim attHeads() As String = {"Attendance Type Name", "Employee Name"}
        Dim foundAcc As Boolean = False, foundInv As Boolean = False, foundCC As Boolean = False
        Dim foundBW As Boolean = False, foundAtt As Boolean = False
        Try
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            For i As Integer = 1 To Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select()
                Dim shtName As String = Globals.ThisAddIn.Application.ActiveSheet.Name
                ' Sheets named with "_Altered" or "_Copy" are skipped, as are sheets whose used
                ' range is only the heading row.
                If shtName.Contains("_Altered") Or shtName.Contains("_Copy") Then Continue For
                If Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count <= 1 Then Continue For
                Dim lastCol As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                Dim isMaster As Boolean = False
                ' A ledger sheet with "IsBillWiseOn" in C1 holds bill-wise ledgers, not accounting masters.
                Dim isBillWise As Boolean = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value) = "IsBillWiseOn"
                ' When isBillWise is true, every column counts as bill-wise before the arrays are
                ' checked, so a sheet with A1 "Ledger Name" and C1 "IsBillWiseOn" sets foundBW
                ' only, never foundAcc. Otherwise the first array that contains the heading wins,
                ' in the order accounting, inventory, cost-centre, attendance.
                For c As Integer = 1 To lastCol
                    Dim head As String = CStr(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value)
                    If isBillWise Then
                        foundBW = True : isMaster = True
                    ElseIf accHeads.Contains(head) Then
                        foundAcc = True : isMaster = True
                    ElseIf invHeads.Contains(head) Then
                        foundInv = True : isMaster = True
                    ElseIf ccHeads.Contains(head) Then
                        foundCC = True : isMaster = True
                    ElseIf attHeads.Contains(head) Then
                        foundAtt = True : isMaster = True
                    End If
                Next
                ' The Contains guard keeps the list free of repeated names.
                If isMaster And Not sheetNamescontainingMasters.Contains(shtName) Then
                    sheetNamescontainingMasters.Add(shtName)
                End If
            Next
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()

            ' Accounting outranks inventory: with a "Ledger Name" sheet and a "Unit Name" sheet
            ' both found, only rb_Accounting is ticked. Options are only ever set to True here,
            ' never cleared.
            If foundAcc Then
                rb_Accounting.Checked = True
            ElseIf foundInv Then
                rb_Inventories.Checked = True
            End If
            If foundCC Then chk_CostCentres.Checked = True
            If foundBW Then chk_BillWise.Checked = True
            If foundAtt Then chk_Attendance.Checked = True
        Catch ex As Exception
        End Try
        ' A separate Try makes sure the first sheet is activated even when the scan threw before
        ' reaching the earlier Activate, and the Excel settings below are restored on every path.
        Try
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
        Catch ex As Exception
        End Try
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

End Class
