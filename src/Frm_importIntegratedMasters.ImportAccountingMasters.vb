' Imports accounting or inventory masters from sheets of the active Excel workbook. For each
' checked sheet that is also listed in sheetNamescontainingAccMasters, it selects the sheet,
' deletes blank rows, runs ValidateMandatoryField, then scans header row 1 for a group, ledger or
' voucher type name column. The first matching column selects Frm_ImportGroups, Frm_ImportLedgers
' or Frm_ImportVoucherTypes, configured from the XML, Import and Update options. The sheet name is
' shared through GlobalVariable1.ShtName, and the exitsub flag can stop the whole run.
Imports Excel = Microsoft.Office.Interop.Excel
Imports PRISAREX_PF

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

#Region "ACCOUNTING"
    ''' <summary>
    ''' Releases a COM reference to an Excel object. GC.Collect sits in Finally, so it runs whether
    ''' or not ReleaseComObject throws.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    Protected Sub ImportAccountingMasters()
        Dim j As Integer
        ' Only the progress message depends on rb_Accounting; both modes import the same way.
        If rb_Accounting.Checked = True Then
            processThread.Show("Importing Accounting Masters...Please wait.")
        Else
            processThread.Show("Importing Inventories Masters...Please wait.")
        End If

        For i As Integer = 0 To chkl_Masters.CheckedItems.Count - 1

            ' Checked items not listed in sheetNamescontainingAccMasters are skipped without any
            ' message.
            If sheetNamescontainingAccMasters.Contains(chkl_Masters.CheckedItems(i).ToString) Then

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_Masters.CheckedItems(i).ToString).Select()
                j = 1 'To Select Fields(Columns) neccessary for Import
                ' j bounds the header scan below and overwrites the 1 set on the previous line.
                ' For example, a used range spanning columns A to F gives j = 6.
                j = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
                GlobalVariable1.ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name

                '''''''''''---code to Delete Blank record lines 
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ShtName).Select()
                ' Any error while deleting blank rows is reported and stops the import before
                ' validation.
                Try
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                    Dim rng As Excel.Range = Globals.ThisAddIn.Application.Selection
                    If (rng Is Nothing) Then
                    Else
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Dim i_1 As Integer
                        Dim _cnt As Integer = 0
                        ' Rows are checked from the bottom up, so a deletion never shifts a row
                        ' that is still to be checked. If rows 3 and 4 were both blank, deleting
                        ' row 3 in a top-down loop would move row 4 into row 3, and that row would
                        ' be skipped.
                        For i_1 = rng.Rows.Count To 1 Step -1
                            Dim row As Excel.Range = rng.Cells(i_1, 1).EntireRow
                            ' CountA on EntireRow counts non-empty cells across the whole
                            ' worksheet row, not just the used range.
                            If Globals.ThisAddIn.Application.WorksheetFunction.CountA(row) = 0 Then

                                _cnt = _cnt + 1
                                ' The notice and its two-second pause happen only once, on the
                                ' first blank row found.
                                If _cnt = 1 Then
                                    processThread.Show("Blank rows are being deleted...Please wait")
                                    Threading.Thread.Sleep(2000)
                                End If
                                row.Delete()
                            End If
                        Next


                        GlobalVariable1.EndPrb()


                    End If

                Catch ex As Exception
                    GlobalVariable1.EndPrb()
                    System.Windows.Forms.MessageBox.Show("Blank rows could not be removed from sheet " & GlobalVariable1.ShtName & ": " & ex.Message)
                    ' Exit Sub also abandons every remaining checked sheet.
                    Exit Sub
                End Try
                '''''''''''---code to Delete Blank record lines ends ***"

                ValidateMandatoryField()

                ' When exitsub is True, the whole import ends. This includes the remaining sheets
                ' and the EndPrb call at the end.
                If exitsub = True Then Exit Sub

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ShtName).Select()

                ' Exit For in each branch means only one import runs per sheet. The leftmost
                ' matching column decides which one. Headers "Ledger Name" in A and "Group Name"
                ' in C import ledgers.
                For i2 As Integer = 1 To j
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ShtName).Select()

                    ' "Group Name" and "New Group Name" both lead here. The header text does not
                    ' set ActionType; the rb_Import option does.
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i2).value = "Group Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i2).value = "New Group Name" Then

                        Dim MasterGroupImport_frm As New Frm_ImportGroups

                        ' For XML output, the form also gets the folder from txt_FolderPath.
                        ' Otherwise the form's own defaults for these two members stay in place.
                        If rb_XML.Checked = True Then
                            MasterGroupImport_frm.AsXMlData = True
                            MasterGroupImport_frm.savePAth = txt_FolderPath.Text
                        End If

                        ' Unless rb_Import is checked, the action is always "Update".
                        If rb_Import.Checked = True Then
                            MasterGroupImport_frm.ActionType = "Import"
                        Else
                            MasterGroupImport_frm.ActionType = "Update"

                        End If


                        ' PerformFunction finishes before the loop moves on to the next checked
                        ' sheet.
                        MasterGroupImport_frm.PerformFunction()

                        Exit For

                    End If
                    '**********************Ledgers Import********************************

                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i2).value = "Ledger Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i2).value = "New Ledger Name" Then

                        Dim MasterLedgerImport_frm As New Frm_ImportLedgers

                        If rb_XML.Checked = True Then
                            MasterLedgerImport_frm.AsXMlData = True
                            MasterLedgerImport_frm.savePAth = txt_FolderPath.Text
                        End If

                        If rb_Import.Checked = True Then
                            MasterLedgerImport_frm.ActionType = "Import"
                        Else
                            MasterLedgerImport_frm.ActionType = "Update"

                        End If


                        MasterLedgerImport_frm.PerformFunction()

                        Exit For

                    End If
                    '**********************Voucher Types Import********************************
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i2).value = "Voucher Type Name" Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i2).value = "New Voucher Type Name" Then

                        Dim MasterVoucherTypeImport_frm As New Frm_ImportVoucherTypes

                        If rb_XML.Checked = True Then
                            MasterVoucherTypeImport_frm.AsXMlData = True
                            MasterVoucherTypeImport_frm.savePAth = txt_FolderPath.Text
                        End If

                        If rb_Import.Checked = True Then
                            MasterVoucherTypeImport_frm.ActionType = "Import"
                        Else
                            MasterVoucherTypeImport_frm.ActionType = "Update"

                        End If


                        MasterVoucherTypeImport_frm.PerformFunction()

                        Exit For

                    End If



                Next
            End If
        Next
        ' EndPrb is called here only in accounting mode.
        If rb_Accounting.Checked = True Then
            GlobalVariable1.EndPrb()

        End If

    End Sub

#End Region
End Class
