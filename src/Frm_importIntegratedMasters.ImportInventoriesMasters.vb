' For each sheet ticked in chkl_Masters that also appears in sheetNamescontainingInvMasters, the
' code activates the sheet, deletes its fully blank rows and runs ValidateMandatoryField. It then
' reads the row-1 headers to choose one importer form. That form takes its XML-output and
' Import/Update settings from this form's radio buttons and runs PerformFunction.
' GlobalVariable1.ShtName holds the name of the sheet being worked on. A failed blank-row cleanup,
' or exitsub being True after validation, ends the whole method, so later ticked sheets are not
' processed.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Threading
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    Protected Sub ImportInventoriesMasters()
        For m As Integer = 0 To chkl_Masters.CheckedItems.Count - 1

            ' The checked item's text is used both as the lookup key and as the worksheet name, so
            ' unlisted items are skipped.
            If sheetNamescontainingInvMasters.Contains(chkl_Masters.CheckedItems(m).ToString) Then
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(chkl_Masters.CheckedItems(m).ToString).Select()
                Dim columnscount = 1
                ' The column count is taken before blank rows are removed, which is safe because
                ' deleting rows does not change it. It bounds the header scan below.
                columnscount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

                GlobalVariable1.ShtName = Globals.ThisAddIn.Application.ActiveSheet.Name
                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ShtName).select


                Try

                    ' Row indexes in rngsel are relative to the used range, so r = 1 is the first
                    ' used row, not necessarily sheet row 1.
                    Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Select()
                    Dim rngsel As Microsoft.Office.Interop.Excel.Range = Globals.ThisAddIn.Application.Selection
                    If Not rngsel Is Nothing Then
                        Globals.ThisAddIn.Application.ScreenUpdating = False
                        Dim rowcount As Integer = 0
                        Dim count As Integer = rngsel.Rows.Count
                        ' Walking from the bottom up keeps the indexes of unvisited rows stable
                        ' after a delete. For example, with 5 rows where rows 2 and 4 are blank,
                        ' row 4 is deleted first and row 2 is still at index 2.
                        For r As Integer = count To 1 Step -1
                            Dim rOW As Microsoft.Office.Interop.Excel.Range = rngsel.Cells(r, 1).EntireRow
                            ' CountA returns zero only when no cell in the whole worksheet row
                            ' holds anything.
                            If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(rOW) = 0) Then
                                rowcount += 1
                                ' The progress message and the two-second pause happen once per
                                ' sheet, on the first blank row found.
                                If (rowcount = 1) Then
                                    WINCER_PF.processThread.Show("Blank rows are being deleted...Please wait")
                                    Thread.Sleep(2000)
                                End If
                                rOW.Delete()
                            End If
                        Next
                        ' The progress display is closed even when no blank row was deleted.
                        GlobalVariable1.EndPrb()
                    End If
                Catch ex As Exception
                    ' Any exception ends the progress display, reports the sheet by ShtName and
                    ' leaves the method, skipping all remaining sheets.
                    GlobalVariable1.EndPrb()
                    System.Windows.Forms.MessageBox.Show("Blank rows could not be removed from sheet " & GlobalVariable1.ShtName & ": " & ex.Message)
                    Exit Sub
                End Try

                ValidateMandatoryField()
                ' A True exitsub after validation stops this sheet and all later ones.
                If exitsub = True Then
                    Exit Sub
                End If

                ' The first column whose row-1 value matches a known header picks the importer,
                ' and Exit For ensures only one importer runs per sheet. For example, headers
                ' "Stock Item Name" in column 1 and "Stock Group Name" in column 2 run
                ' Frm_Stock_Items only.
                For i As Integer = 1 To columnscount Step 1
                    ' The sheet is re-selected before each header read so that ActiveSheet refers
                    ' to this sheet during the comparisons.
                    Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(GlobalVariable1.ShtName).select()
                    If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Unit Name" _
                    Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "New Unit Name" Then


                        Dim Rslt As New Frm_ImportUnits
                        ' The XML path is set only when rb_XML is checked; otherwise the importer
                        ' keeps its own defaults for AsXMlData and savePAth.
                        If rb_XML.Checked = True Then
                            Rslt.AsXMlData = True
                            Rslt.savePAth = txt_FolderPath.Text
                        End If
                        ' Any state other than rb_Import being checked results in "Update".
                        If rb_Import.Checked = True Then
                            Rslt.ActionType = "Import"
                        Else
                            Rslt.ActionType = "Update"
                        End If
                        Rslt.PerformFunction()

                        Exit For
                    ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Godown Name" _
                    Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "New Godown Name" Then


                        Dim Rslt As New Frm_ImportGodowns
                        If rb_XML.Checked = True Then
                            Rslt.AsXMlData = True
                            Rslt.savePAth = txt_FolderPath.Text
                        End If
                        If rb_Import.Checked = True Then
                            Rslt.ActionType = "Import"
                        Else
                            Rslt.ActionType = "Update"
                        End If
                        Rslt.PerformFunction()
                        Exit For
                    ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Stock Group Name" _
                    Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "New Stock Group Name" Then


                        ' The "Stock Group Name" headers are handled by Frm_ImportStockItems, a
                        ' different form from the one used for "Stock Item Name".
                        Dim Rslt As New Frm_ImportStockItems
                        If rb_XML.Checked = True Then
                            Rslt.AsXMlData = True
                            Rslt.savePAth = txt_FolderPath.Text
                        End If
                        If rb_Import.Checked = True Then
                            Rslt.ActionType = "Import"
                        Else
                            Rslt.ActionType = "Update"
                        End If
                        Rslt.PerformFunction()
                        Exit For
                    ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Stock Category Name" _
                    Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "New Stock Category Name" Then


                        Dim Rslt As New Frm_StockCategories
                        If rb_XML.Checked = True Then
                            Rslt.AsXMlData = True
                            Rslt.savePAth = txt_FolderPath.Text
                        End If
                        If rb_Import.Checked = True Then
                            Rslt.ActionType = "Import"
                        Else
                            Rslt.ActionType = "Update"
                        End If
                        Rslt.PerformFunction()
                        Exit For
                    ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Stock Item Name" _
                    Or Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "New Stock Item Name" Then


                        Dim Rslt As New Frm_Stock_Items
                        If rb_XML.Checked = True Then
                            Rslt.AsXMlData = True
                            Rslt.savePAth = txt_FolderPath.Text
                        End If
                        If rb_Import.Checked = True Then
                            Rslt.ActionType = "Import"
                        Else
                            Rslt.ActionType = "Update"
                        End If
                        Rslt.PerformFunction()
                        Exit For
                    ElseIf Globals.ThisAddIn.Application.ActiveSheet.Cells(1, i).Value = "Symbol" Then


                        ' Currency sheets are recognised by a "Symbol" header alone, with no "New"
                        ' variant.
                        Dim Rslt As New Frm_Import_Currencies
                        If rb_XML.Checked = True Then
                            Rslt.AsXMlData = True
                            Rslt.savePAth = txt_FolderPath.Text
                        End If
                        If rb_Import.Checked = True Then
                            Rslt.ActionType = "Import"
                        Else
                            Rslt.ActionType = "Update"
                        End If
                        Rslt.PerformFunction()
                        Exit For
                    End If
                Next
            End If

        Next
        ' The progress display is closed once more after every ticked sheet has been handled.
        GlobalVariable1.EndPrb()
    End Sub

End Class
