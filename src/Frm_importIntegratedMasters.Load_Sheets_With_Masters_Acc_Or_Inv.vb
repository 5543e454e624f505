' Lists the sheets of the active Excel workbook that hold accounting or inventory masters in a
' checked list, so the user can choose which to import. It reads the row-1 headers of each sheet
' and sorts matching sheets into an accounting list or an inventory list, recording a
' header-to-sheet mapping in DictToArrangeSheets. The radio buttons then decide which list fills
' chkl_Masters. Excel alerts and screen updating are turned off for the scan and turned back on at
' every exit.
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    Public Sub Load_Sheets_With_Masters_Acc_Or_Inv()

        ' Clearing the mapping, the checklist and both sheet lists first lets a second call start
        ' fresh rather than add to earlier results.
        DictToArrangeSheets.Clear()
        chkl_Masters.Items.Clear()

        sheetNamescontainingAccMasters.Clear()
        sheetNamescontainingInvMasters.Clear()

        Try
            ' Selecting each sheet below would otherwise redraw Excel, so screen updating is off
            ' until the method ends.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False

            Dim rowCount As Integer = 1

            rowCount = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count

            Dim IstcellShtName As String = Nothing

            ' An error on one sheet ends the whole scan here, but sheets found before it are kept
            ' and still listed.
            Try
                For i As Integer = 1 To rowCount
                    ' Selecting a sheet makes it ActiveSheet, and every cell read below goes
                    ' through ActiveSheet. That is why the first sheet is activated again at the
                    ' end.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select()
                    IstcellShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                    ' Sheets whose names contain "_Altered" or "_Copy" are skipped, so they never
                    ' appear as masters.
                    If IstcellShtName.Contains("_Altered") Then
                        Continue For
                    ElseIf IstcellShtName.Contains("_Copy") Then
                        Continue For
                    End If

                    Dim LastCol As Integer = 1
                    LastCol = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                    Dim LastRow As Integer = 1
                    LastRow = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                    ' Only sheets with more than one used row, a header plus at least one row of
                    ' data, are examined.
                    If LastRow > 1 Then
                        For c As Integer = 1 To LastCol
                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Group Name" Or
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Voucher Type Name" Then
                                ' Errors from Add are ignored, so the sheet is still added to the
                                ' list below.
                                Try
                                    DictToArrangeSheets.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value, IstcellShtName)
                                Catch ex As Exception
                                End Try
                                ' The sheet is added once for each matching header column, so a
                                ' sheet with several matching headers can appear more than once.
                                sheetNamescontainingAccMasters.Add(IstcellShtName)
                            ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Ledger Name" And
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 3).Value <> "IsBillWiseOn" Then
                                Try
                                    DictToArrangeSheets.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value, IstcellShtName)
                                Catch ex As Exception
                                End Try
                                sheetNamescontainingAccMasters.Add(IstcellShtName)
                            End If

                            If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Unit Name" Or
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Stock Group Name" Or
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Stock Category Name" Or
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Stock Item Name" Or
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Godown Name" Or
                            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value = "Symbol" Then
                                Try
                                    DictToArrangeSheets.Add(Globals.ThisAddIn.Application.ActiveSheet.Cells(1, c).Value, IstcellShtName)
                                Catch ex As Exception
                                End Try
                                sheetNamescontainingInvMasters.Add(IstcellShtName)
                            End If
                        Next
                    End If

                Next
            Catch ex As Exception
            End Try

            ' If no masters of either kind are found, nothing is listed. If only inventory masters
            ' are found, the inventory option is selected. Otherwise the accounting sheets are
            ' listed.
            If sheetNamescontainingAccMasters.Count = 0 And sheetNamescontainingInvMasters.Count = 0 Then

            ElseIf sheetNamescontainingAccMasters.Count = 0 And Not sheetNamescontainingInvMasters.Count = 0 Then
                rb_Inventories.Checked = True
            Else
                For i As Integer = 0 To sheetNamescontainingAccMasters.Count - 1
                    chkl_Masters.Items.Add(sheetNamescontainingAccMasters(i).ToString())
                Next

            End If

            ' The radio button may already have been checked before this call, so its state, and
            ' not only the branch above, decides whether inventory sheets are added.
            If rb_Inventories.Checked = True Then
                If sheetNamescontainingInvMasters.Count = 0 Then
                    ' With no inventory sheets, the method switches to the accounting option when
                    ' it can, restores Excel's settings and exits before the select-all step.
                    MessageBox.Show(Me, "Current workbook does not contain Inventories masters.", "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If Not sheetNamescontainingAccMasters.Count = 0 Then
                        rb_Accounting.Checked = True
                    Else
                        rb_Inventories.Checked = False
                    End If
                    Globals.ThisAddIn.Application.DisplayAlerts = True
                    Globals.ThisAddIn.Application.ScreenUpdating = True
                    Exit Sub
                End If
                For i As Integer = 0 To sheetNamescontainingInvMasters.Count - 1
                    chkl_Masters.Items.Add(sheetNamescontainingInvMasters(i).ToString())
                Next
            End If

            ' Every listed sheet starts out ticked.
            chk_SelectAll.Checked = True
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            ' On any error, the first sheet is activated and alerts and screen updating are turned
            ' back on, as on a normal exit.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End Try

    End Sub

End Class
