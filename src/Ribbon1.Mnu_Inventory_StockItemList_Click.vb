Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Imports System.Net.Http

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private Sub Mnu_Inventory_StockItemList_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles Mnu_TCAAT_StockItemList.Click
        Dim result = MessageBox.Show("Do you want to import ""Stock Item List details"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            Try
                TallyCrush()
                ' When TallyCrush leaves CrushTally as "Yes", the save and the summary are
                ' skipped, but the jump still restores Excel's display settings and logs the
                ' click.
                If CrushTally = "Yes" Then
                    GoTo S_L
                End If

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim wbkname As String
                    Dim [structure] As String
                    wbkname = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    ' A FullName without a backslash or forward slash means the workbook has never been saved. Only
                    ' such a workbook is saved to the per-user temporary folder.
                    If (wbkname.Contains("\") Or wbkname.Contains("/")) = True Then
                    Else
                        ' Date and time down to the millisecond are appended so repeated saves of
                        ' the same workbook name do not collide.
                        [structure] = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & [structure] & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
                    End If
                Catch ex As Exception
                End Try


                Dim frmStockSummary As New Frm_StockSummary
                frmStockSummary.Inventory_GroupSummary()

                If frmStockSummary.Dgv_StockSummary.Rows.Count = 0 Then
                    frmStockSummary.Close()
                Else
                    frmStockSummary.Dispose()
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True
                Exit Sub
            End Try

S_L:
            ' This runs on every confirmed path that does not fail, including the skip and after swallowed save errors.
            Globals.ThisAddIn.Application.ScreenUpdating = True : Globals.ThisAddIn.Application.DisplayAlerts = True
            Try
                ' Task.Run keeps analytics off the ribbon thread. The Try only catches failures to
                ' start the task, not errors inside Add_MixPanel.
                Task.Run(Function() Add_MixPanel($"Stock Items -{Mnu_TCAAT_StockItemList.Label}", Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
            Catch ex As Exception
            End Try
        Else

            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        End If
    End Sub

End Class
