' Two ribbon click handlers follow one sequence. Each records the chosen export mode in shared
' flags, calls TallyCrush, and continues only when CrushTally is not "Yes". It then makes sure the
' active workbook has a file path and opens a modal export form. Whether the form closes or an
' error is shown, it clears its flags, turns Excel screen updating and alerts back on, and queues
' a usage event through Add_MixPanel on a background task.
Imports System.Security.Cryptography
Imports System.Threading
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime.Remoting.Messaging
Imports Microsoft.Office.Tools.Ribbon
Imports System.IO.Compression

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

#Region "Export from Tally TCAAT Pro"
    ''' <summary>
    ''' The button's Id decides whether the TCAAT Pro flag or the audit flag is raised; an Id
    ''' matching neither case leaves both flags as they were.
    ''' </summary>
    Private Sub Mnu_Inventory_Transactions_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_InventoryTransactions.Click
        Dim M_Button As RibbonButton = TryCast(sender, RibbonButton)
        Select Case M_Button.Id
            Case "Mnu_TCAATPro_InventoryTransactions"
                TCAAT_Pro_SelectState = True
            Case "Mnu_TA_Inventory"
                TCAAT_Audit_SelectState = True
        End Select

        Try
            TallyCrush()
            ' A CrushTally value of "Yes" skips the save and the form, but the flag reset and
            ' Excel cleanup below still run.
            If CrushTally <> "Yes" Then
                Try
                    ' Alerts are turned off so SaveAs cannot stop on a prompt; a save failure is
                    ' swallowed, so the form still opens for a workbook that stays unsaved.
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim fname As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    ' A FullName without a backslash or forward slash means the workbook was never saved to disk,
                    ' so it is saved first before the dialog opens.
                    If Not (fname.Contains("\") Or fname.Contains("/")) Then
                        ' Example: "Book1" on 5 Jan 2024 at 10:07:02.482 becomes
                        ' Book1_20240105_100702_482.xlsx in the user's TemporaryFiles folder.
                        Dim tmpname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                        CType(Globals.ThisAddIn.Application.ActiveWorkbook, Excel.Workbook).SaveAs("C:\ProgramData\Fabrikam\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & tmpname & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
                    End If
                Catch ex As Exception

                End Try

                Dim Frm As New Frm_ExportInventoriesVouchersFromTally
                ' ShowDialog blocks this handler until the form closes, so the mode flags stay
                ' raised the whole time the form is open.
                Frm.ShowDialog()
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try

        ' Reached after the form closes or after an error message, so the next click starts with
        ' both flags false.
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False

        Globals.ThisAddIn.Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True
        ' The Catch only covers starting the task; the work is not awaited, so a failure inside
        ' Add_MixPanel never reaches the user and does not delay the ribbon.
        Try
            ' Run the task asynchronously
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_InventoryTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Runs the same sequence as the inventory transactions handler, but only the
    ''' "Mnu_TCAATPro_StockSummary" Id raises a flag, and it opens Frm_StockSummaryItemwiseGroup.
    ''' </summary>
    Private Sub Mnu_tCAAT_Document_StockSumLedgerGrp_Click(ByVal sender As Object, ByVal e As RibbonControlEventArgs) Handles Mnu_TCAAT_StockSummary.Click
        Dim M_Button As RibbonButton = TryCast(sender, RibbonButton)
        Select Case M_Button.Id
            Case "Mnu_TCAATPro_StockSummary"
                TCAAT_Pro_SelectState = True
        End Select

        Try
            TallyCrush()
            If CrushTally <> "Yes" Then
                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim fname As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    ' A workbook whose FullName has no folder part is first saved as an .xlsx copy
                    ' in the user's TemporaryFiles folder, named as in the first handler's
                    ' example.
                    If Not (fname.Contains("\") Or fname.Contains("/")) Then
                        Dim tmpname As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                        CType(Globals.ThisAddIn.Application.ActiveWorkbook, Excel.Workbook).SaveAs("C:\ProgramData\Fabrikam\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & tmpname & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, , , , False)
                    End If
                Catch ex As Exception

                End Try
                Dim Frm As New Frm_StockSummaryItemwiseGroup
                Frm.ShowDialog()
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "eCAAT", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try

        ' Only the Pro flag is cleared here because this handler never raises the audit flag.
        TCAAT_Pro_SelectState = False

        Globals.ThisAddIn.Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True

        ' Reports this menu's label together with its group label and parent menu label.
        Try
            ' Run the task asynchronously
            System.Threading.Tasks.Task.Run(Function() GlobalFunctions.Add_MixPanel(Mnu_TCAAT_StockSummary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label))
        Catch ex As Exception
        End Try
    End Sub
#End Region

End Class
