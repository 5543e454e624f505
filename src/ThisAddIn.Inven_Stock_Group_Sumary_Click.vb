' Handles a command bar button click: after a Yes/No prompt it runs TallyCrush, and unless
' CrushTally then reads "Yes", it has a Frm_StockSummary run StockSummary and ends that form
' according to its grid's row count. Excel's screen updating and alerts are switched back on in
' both branches.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports TALLY_IF
Imports System.IO.Directory
Imports System.Security.Permissions
Imports System.Security
Imports Microsoft.Win32.TaskScheduler
Imports System.Net.Mail
Imports Office = Microsoft.Office.Core
Imports Newtonsoft.Json
Imports System.Net.Http
Imports Microsoft.Office.Interop.Excel
Imports Mixpanel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Tools.Excel.ControlCollection
Imports System.Security.Cryptography.X509Certificates

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Private Sub Inven_Stock_Group_Sumary_Click(Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Stock_Group_Sumary.Click
        Dim TAL = MessageBox.Show("Do you want to import ""Stock Summary details"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If TAL = DialogResult.Yes Then
            Try
                TallyCrush()
                ' Only the exact value "Yes" skips the form; any other value goes on to the stock
                ' summary.
                If CrushTally = "Yes" Then
                Else
                    Dim obj As New Frm_StockSummary
                    obj.StockSummary()
                    ' The row count is read after StockSummary returns; zero rows leads to Close,
                    ' any rows to Dispose.
                    If obj.DGV_Display.Rows.Count = 0 Then
                        obj.Close()
                    Else
                        obj.Dispose()
                    End If
                End If
            Catch ex As Exception
            End Try
        Else
            ' Answering No restores the same two settings as the Yes path before leaving.
            Application.DisplayAlerts = True
            Application.ScreenUpdating = True
            Exit Sub
        End If
        ' Reached after the Yes path, including when an exception inside the Try is caught.
        Application.ScreenUpdating = True
        Application.DisplayAlerts = True
    End Sub
End Class
