' Handles the cost-centre transactions ribbon click by flagging which menu raised it, running the
' TallyCrush check, saving a never-saved workbook into a per-user temporary folder and then
' showing the cost-centre form modally. Once the form closes, or any step fails, the flags are
' cleared, screen updating and alerts are restored, and the menu labels are passed to Add_MixPanel
' on a background task.
Imports System.Threading.Tasks
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Imports System.Net.Http
Imports Newtonsoft.Json
Imports WINCER_Tab.CustomTabControl
Imports System.Data.SqlClient
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private Sub Mnu_tCAAT_Cost_Transactions_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_CCTransactions.Click
        Dim selectedButton As Microsoft.Office.Tools.Ribbon.RibbonButton = TryCast(sender, RibbonButton)
        ' A click sets at most one of the two flags, and other button ids set neither.
        If selectedButton.Id = "Mnu_TCAATPro_CCTransactions" Then
            TCAAT_Pro_SelectState = True

        ElseIf selectedButton.Id = "Mnu_TA_CostCentre" Then
            TCAAT_Audit_SelectState = True

        End If
        Try
            TallyCrush()
            ' When CrushTally is "Yes", the save and the form are skipped, but the reset steps
            ' below still run.
            If CrushTally = "Yes" Then Exit Try
            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim filePath As String
                filePath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' An unsaved workbook's FullName has no folder, so a missing backslash and forward slash marks it as
                ' never saved.
                If filePath.Contains("\") Or filePath.Contains("/") Then
                    'do nothing
                Else

                    ' Date and time down to the millisecond keep repeat saves apart, e.g. Book1 on
                    ' 5 Jan 2024 at 10:07:02.342 gives "Book1_20240105_100702_342.xlsx".
                    Dim CurrentFileName_t As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    ' If the save fails, the inner Catch swallows it, so the form still opens.
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\Contoso\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & CurrentFileName_t & ".xlsx", XlFileFormat.xlOpenXMLWorkbook)
                End If
            Catch ex As Exception
            End Try

            Dim cc As New Frm_CostCentre
            ' ShowDialog blocks, so both flags stay set for as long as the form is open.
            cc.ShowDialog()
        Catch ex As Exception
        End Try
        TCAAT_Pro_SelectState = False
        TCAAT_Audit_SelectState = False

        Globals.ThisAddIn.Application.ScreenUpdating = True

        Globals.ThisAddIn.Application.DisplayAlerts = True
        Try
            ' The task is not awaited, so this Catch only sees errors raised while starting it,
            ' not errors inside Add_MixPanel.
            Task.Run(Function() Add_MixPanel(Mnu_TCAAT_CCTransactions.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label))
        Catch ex As Exception
        End Try
    End Sub

End Class
