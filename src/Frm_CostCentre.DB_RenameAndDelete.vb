' Deletes any Category1 to Category4 columns from the active Excel sheet, then replaces the
' placeholder text CostCentre1 to CostCentre4 throughout that sheet with the first four entries of
' Ary_ListOfCC. Column deletion runs first, so the renaming only touches the columns that remain.
' Each replacement sits in its own empty Try/Catch, so a missing list entry or a failed replace
' skips only that placeholder and the rest still run.
Imports T_CAAT.CustomTabControl
Imports Microsoft
Imports System.Math

Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Web
Imports Microsoft.Win32.TaskScheduler
Imports Microsoft.Office
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form


    Private Sub DB_RenameAndDelete()
        ' Suppresses Excel prompts, such as the "nothing found" message Replace can raise, and
        ' screen redraws while columns are deleted and text is replaced.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim j As Integer

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select()

            ' Only the first 40 columns are checked. Scanning right to left means a deletion
            ' shifts only columns that were already checked; for example, with Category2 in column
            ' 5 and Category1 in column 6, j=6 removes Category1 and then j=5 still finds
            ' Category2.
            For j = 40 To 1 Step -1

                ' The four tests run one after another and each re-reads row 1 at column j, so a
                ' column shifted into j by the previous delete is still tested.
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Category4" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If

                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Category3" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If

                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Category2" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
                If Globals.ThisAddIn.Application.ActiveSheet.Cells(1, j).Value = "Category1" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(j).Select()
                    Globals.ThisAddIn.Application.Selection.Delete()
                End If
            Next j

        Catch ex As Exception

        End Try

        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()


        Try

            ' Now rename the headers to std ones
            Dim CC1 As String = Nothing
            Dim CC2 As String = Nothing
            Dim CC3 As String = Nothing
            Dim CC4 As String = Nothing


            ' Item(0) throws when the list is empty; the empty Catch then leaves the CostCentre1
            ' text unchanged.
            Try
                CC1 = Ary_ListOfCC.Item(0)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                ' xlPart with MatchCase False replaces the placeholder anywhere inside a cell, in
                ' any case, so "costcentre1 Total" becomes the first entry followed by " Total".
                ' If() turns a Nothing entry into "", which erases the placeholder.
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre1", Replacement:=If(CC1, ""), LookAt:=Excel.XlLookAt.xlPart,
               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception

            End Try

            Try
                CC2 = Ary_ListOfCC.Item(1)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre2", Replacement:=If(CC2, ""), LookAt:=Excel.XlLookAt.xlPart,
               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception

            End Try

            Try
                CC3 = Ary_ListOfCC.Item(2)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre3", Replacement:=If(CC3, ""), LookAt:=Excel.XlLookAt.xlPart,
               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception

            End Try


            ' Same pattern for the fourth entry; a list with only three entries leaves CostCentre4
            ' unchanged.
            Try
                CC4 = Ary_ListOfCC.Item(3)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre4", Replacement:=If(CC4, ""), LookAt:=Excel.XlLookAt.xlPart,
               SearchOrder:=Excel.XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, ReplaceFormat:=False)

                ' Leaves the selection on A1 after the last replacement.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

    End Sub

End Class
