' Two ribbon click handlers, each of which stops early when the shared OneDrive or read-only flag,
' read right after its verify call, is "Yes". Otherwise each opens a modal form, brings the Excel
' window back to the front, and then logs the click with the menu and group labels on a background
' task. The statistics handler also sets and later clears a Pro flag, runs TallyCrush first, and
' restores Excel's screen updating and alerts.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports System.Data
Imports System.Net.Http
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.Win32
Imports WINCER_PF
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports _Excel = Microsoft.Office.Interop.Excel

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private Sub Mnu_E2T_Statistics_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_ImportStatistics.Click
        'Declare A Button
        Dim btn As RibbonButton = TryCast(sender, RibbonButton)
        If btn.Id = "Mnu_tCAAT_Document_Statistics_Pro" Then
            ' An early exit through the checks below skips the reset at the end of this handler,
            ' so the flag stays True.
            e2TallySoftPro_Status = True
        End If
        Try
            Call Verify_WhetherFileSavedInOneDrive()
            If File_StoredInOneDrive = "Yes" Then Exit Sub
        Catch ex As Exception
        End Try
        Call VerifyWhetherExcelReadOnly()
        Try
            If File_ReadOnlyStatus = "Yes" Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Try
            ' Clears the activity-log names before the run, so an earlier run's values are not
            ' carried over.
            ActLogWorkbookName = ""
            ActLogWorkSheetName = ""
            ActLogFilePath = ""
            Call TallyCrush()
            ' When CrushTally is "Yes", the form is skipped, but the reset, usage update and
            ' logging below still run.
            If CrushTally = "Yes" Then
            Else
                Dim frm As New Frm_Statistics
                frm.ShowDialog()
                Try
                    ' After the modal form closes, focus is handed back to the Excel window, and
                    ' any failure is ignored.
                    AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        ' This runs on every path that gets past the two checks.
        e2TallySoftPro_Status = False
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        e2TSoft_UpdateMostUsedFunctions("Statistics", "", "Import2Tally")
        Try
            ' The task is not awaited, so this Try only catches errors in starting it, not errors
            ' inside Add_MixPanel.
            Dim t4 As Task = Task.Run(Function() Add_MixPanel(Mnu_TCAAT_ImportStatistics.Label, Group_TCAAT_ImportToTally.Label, ""))
        Catch ex As Exception
        End Try

    End Sub

    Private Sub Mnu_CombineFields_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_HarmoniseSheet.Click

        Try
            Call Verify_WhetherFileSavedInOneDrive()
            If File_StoredInOneDrive = "Yes" Then Exit Sub
        Catch ex As Exception
        End Try
        Call VerifyWhetherExcelReadOnly()
        Try
            If File_ReadOnlyStatus = "Yes" Then
                Exit Sub
            End If
        Catch ex As Exception
        End Try
        Dim ActiveSheetName As String
        ActiveSheetName = Globals.ThisAddIn.Application.ActiveSheet.Name
        Try
            ' Selects the sheet that was active by name before the form opens.
            Globals.ThisAddIn.Application.Worksheets(ActiveSheetName).Select()
        Catch ex As Exception
        End Try
        Dim frm As New Frm_ConfigureAndCreate
        frm.ShowDialog()
        Try
            AppActivate(Globals.ThisAddIn.Application.ActiveWorkbook.Application.Caption)
        Catch ex As Exception
        End Try
        Try
            Dim t4 As Task = Task.Run(Function() Add_MixPanel(Mnu_TCAAT_HarmoniseSheet.Label, Group_TCAAT_DataConversionTool.Label, ""))
        Catch ex As Exception
        End Try
    End Sub

End Class
