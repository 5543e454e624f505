' Handles a command bar button click: after the user confirms, it calls TallyCrush and, unless the
' shared CrushTally value is then "Yes", runs a Frm_CostCategorySummary import, releases the form
' and restores Excel's screen updating and alerts.
Imports System.ComponentModel
Imports Mixpanel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports Microsoft.Office.Tools.Ribbon
Imports Excel = Microsoft.Office.Interop.Excel
Imports DataTable = System.Data.DataTable
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports System
Imports System.Data
Imports Microsoft.Win32
Imports System.Management

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

    Private Sub Cost_Centre_Breakup_Category_Summary_Click(Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles Cost_Centre_Breakup_Category_Summary.Click
        ' Any answer but Yes skips the import and only restores the two Excel settings.
        If MessageBox.Show("Do you want to import ""Category Summary"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            Try
                TallyCrush()
                ' CrushTally is checked after TallyCrush returns, so the form is built only if it
                ' is not then "Yes".
                If CrushTally <> "Yes" Then
                    Dim obj As New Frm_CostCategorySummary
                    obj.CostCategorySummary()
                    ' Zero rows left in the grid by CostCategorySummary lead to Close, and any
                    ' rows lead to Dispose.
                    If obj.DGV_Display.Rows.Count = 0 Then
                        obj.Close()
                    Else
                        obj.Dispose()
                    End If
                End If
            Catch ex As Exception
                ' Exceptions from any step above are shown as a message instead of propagating to
                ' Excel.
                MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' The Catch above reports every exception, so these run even when the import fails and
            ' Excel is not left with screen updating or alerts off.
            Application.ScreenUpdating = True
            Application.DisplayAlerts = True
        Else
            Application.DisplayAlerts = True
            Application.ScreenUpdating = True
        End If

    End Sub

End Class
