' Handles the ribbon command that imports a category summary after the user confirms. It first
' calls TallyCrush and stops early when CrushTally is "Yes". Otherwise it saves a never-saved
' workbook to a per-user temporary folder and runs Frm_CostCategorySummary.CostCategorySummary. It
' restores Excel's alert and screen-update flags on every exit and finally sends a usage event in
' the background.
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports System.Reflection.Emit
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports Microsoft.Win32.TaskScheduler
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading

Partial Public Class Ribbon1
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Private Sub Mnu_tCAAT_Document_Assurance_Cat_Smry_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_CategorySummary.Click
        Dim UserResponse = MessageBox.Show("Do you want to import ""Category Summary"" from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        ' Choosing No restores both flags and leaves before anything else has changed.
        If UserResponse = DialogResult.No Then
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If


        Try
            Call TallyCrush()
            ' When CrushTally reads "Yes" after TallyCrush, Exit Try skips the save and the form
            ' and goes straight to restoring the flags below.
            If CrushTally = "Yes" Then

                Exit Try
            End If


            Try
                Globals.ThisAddIn.Application.DisplayAlerts = False
                Dim filepath = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                ' Only a full name with no folder separator leads to the SaveAs branch, which
                ' saves under the user's TemporaryFiles folder.
                If filepath.Contains("\") Or filepath.Contains("/") Then

                Else

                    Dim fileName As String
                    ' Date and time vary the name, e.g. "Book1_20240105_100702_345.xlsx".
                    fileName = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                    Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & fileName & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                End If
            Catch ex As Exception
            End Try


            Dim caap As New Frm_CostCategorySummary()
            Call caap.CostCategorySummary()
            ' Both branches release the form: Close runs when the grid has no rows, and Dispose
            ' runs otherwise.
            If caap.DGV_Display.Rows.Count = 0 Then
                caap.Close()

            Else
                caap.Dispose()
            End If

        Catch ex As Exception
            ' An error restores both flags and exits, so the usage event below is not sent.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Exit Sub
        End Try

        ' Reached on every path past the prompt, except errors, including the skipped import.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try

            ' The task is not awaited, so exceptions raised inside it escape this Try.
            System.Threading.Tasks.Task.Run(Function() Add_MixPanel($"Breakup -{Mnu_TCAAT_CategorySummary.Label}", Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_CostCentre.Label))
        Catch ex As Exception
        End Try

    End Sub

End Class
