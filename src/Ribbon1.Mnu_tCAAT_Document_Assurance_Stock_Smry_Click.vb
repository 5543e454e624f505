' Handles the Group Summary ribbon menu click. After a Yes/No prompt it calls TallyCrush, and only
' when CrushTally is not "Yes" does it give the workbook a saved path and run Inventory_StockGroup
' on a new Frm_StockSummary. Alerts and screen updating are switched back on at the end, whether
' the import finished or raised an error. It then starts an Add_MixPanel call in the background
' using the menu, group and inventory labels.
Option Strict Off

Imports Microsoft.Office.Tools.Ribbon
Imports Newtonsoft.Json
Imports Microsoft.Win32
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms

Partial Public Class Ribbon1

    Inherits RibbonBase

    Private Sub Mnu_tCAAT_Document_Assurance_Stock_Smry_Click(sender As Object, e As RibbonControlEventArgs) Handles Mnu_TCAAT_GroupSummary.Click


        Dim Result As DialogResult = MessageBox.Show("Do you want to import " & Chr(34) & "Stock Group Summary details" & Chr(34) & " from Tally? ", "eCAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        ' Answering No turns alerts and screen updating back on before leaving, which leaves Excel
        ' in the same state as a full run.
        If Result = DialogResult.No Then
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Exit Sub
        End If

        Try
            Call TallyCrush()

            ' CrushTally is checked after TallyCrush returns, and any value other than "Yes" lets
            ' the import go ahead.
            If CrushTally <> "Yes" Then

                Try
                    Globals.ThisAddIn.Application.DisplayAlerts = False
                    Dim WBFileName As String
                    WBFileName = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                    ' A FullName without a backslash or forward slash means the workbook has never been saved. It
                    ' is then saved as .xlsx in the user's TemporaryFiles folder, named with the
                    ' date and time, e.g. "Book1_20240105_100702_342.xlsx". A failed save is ignored
                    ' and the import still runs.
                    If Not (WBFileName.Contains("\") Or WBFileName.Contains("/")) Then
                        Dim workbook = Globals.ThisAddIn.Application.ActiveWorkbook
                        Dim filename As String = workbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                        Globals.ThisAddIn.Application.ActiveWorkbook.SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & System.Environment.UserName & "\TemporaryFiles\" & filename & ".xlsx", FileFormat:=Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook, CreateBackup:=False)
                    End If
                Catch ex As Exception
                End Try


                Dim FRMU_StockSmry As New Frm_StockSummary
                Call FRMU_StockSmry.Inventory_StockGroup()
                ' The row count of DGV_Display1 decides the cleanup: zero rows closes the form,
                ' and any rows dispose it.
                If FRMU_StockSmry.DGV_Display1.Rows.Count = 0 Then
                    FRMU_StockSmry.Close()
                Else
                    FRMU_StockSmry.Dispose()
                End If

            End If

        Catch ex As Exception
            ' Errors from TallyCrush or the import are shown here, and the code then continues to
            ' the restore steps below.
            MessageBox.Show(ex.Message, "eCAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

        Try
            ' Task.Run does not wait, so this Try catches only errors raised while starting the
            ' task, not errors inside Add_MixPanel.
            Task.Run(Function()


                         Return Add_MixPanel("Stock Items -" & Mnu_TCAAT_GroupSummary.Label, Grp_TCAAT_ExportFromTally.Label, Mnu_TCAAT_Inventory.Label)
                     End Function)
        Catch ex As Exception

        End Try


    End Sub

End Class
