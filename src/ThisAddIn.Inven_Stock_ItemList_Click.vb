Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Net.Http
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports System.Management
Imports System.Security.Cryptography
Imports Microsoft.Win32.TaskScheduler
Imports System.Windows.Forms

Partial Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddInBase

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    Private Sub Inven_Stock_ItemList_Click(Ctrl As CommandBarButton, ByRef CancelDefault As Boolean) Handles Inven_Stock_ItemList.Click
        Dim confirmationResult As DialogResult = MessageBox.Show("Do you want to import ""Stock Item List details"" from Tally? ", "T-CAAT", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        ' If the user declines, Excel alerts and screen updating are turned back on and nothing is
        ' imported.
        If confirmationResult <> DialogResult.Yes Then
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Else
            Try
                Call TallyCrush()
                ' When CrushTally is "Yes", nothing is imported, but alerts and screen updating
                ' are still turned back on below.
                If CrushTally = "Yes" Then
                Else
                    ' Any failure while saving is swallowed, and the import still goes ahead on
                    ' the unsaved workbook.
                    Try
                        ' Alerts stay off from here until the end, so SaveAs runs without
                        ' prompting the user.
                        Globals.ThisAddIn.Application.DisplayAlerts = False
                        Dim FilePath As String = Globals.ThisAddIn.Application.ActiveWorkbook.FullName
                        ' A saved workbook's FullName includes its folder, so a backslash or forward slash means it
                        ' is already on disk; an unsaved one reports only its name, such as
                        ' "Book1".
                        If FilePath.Contains("\") Or FilePath.Contains("/") Then
                        Else
                            ' The name is built from the workbook name, the current date and
                            ' time to the millisecond, e.g. "Book1" on 5 Jan 2024 at 10:07:05.342
                            ' gives "Book1_20240105_100705_342".
                            Dim tempFileName As String = Globals.ThisAddIn.Application.ActiveWorkbook.Name & "_" & Now.ToString("yyyyMMdd_HHmmss_fff")
                            CType(Globals.ThisAddIn.Application.ActiveWorkbook, Excel.Workbook).SaveAs("C:\ProgramData\PRISAREX\T_CAAT\" & Environment.UserName & "\TemporaryFiles\" & tempFileName & ".xlsx", Excel.XlFileFormat.xlOpenXMLWorkbook)
                        End If
                    Catch ex As Exception
                    End Try
                    Dim obj_StockSummary As New Frm_StockSummary
                    obj_StockSummary.Inventory_GroupSummary()
                    If obj_StockSummary.Dgv_StockSummary.Rows.Count = 0 Then
                        obj_StockSummary.Close()
                    Else
                        obj_StockSummary.Dispose()
                    End If
                End If
            Catch ex As Exception
            End Try
            ' This runs whether the import finished, was skipped or threw, because the outer Catch
            ' swallows every exception.
            Globals.ThisAddIn.Application.ScreenUpdating = True
            Globals.ThisAddIn.Application.DisplayAlerts = True
        End If
    End Sub

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Class
