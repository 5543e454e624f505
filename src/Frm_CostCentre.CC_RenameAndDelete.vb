' Removes category columns from the active Excel sheet, then replaces placeholder cost-centre
' tokens with names from Ary_ListOfCC. First it turns off Excel alerts and screen updating. It
' then scans row 1 for columns headed Category1 to Category4 and deletes them. Last, it runs up to
' four sheet-wide text replacements. Each stage has its own empty Catch, so a failure in one stage
' does not stop the stages after it.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Partial Public Class Frm_CostCentre
    Inherits System.Windows.Forms.Form

    Private Sub CC_RenameAndDelete()

        ' With alerts off, Excel shows no confirmation prompts during the deletes and
        ' replacements. With screen updating off, Excel does not redraw on every Select.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Globals.ThisAddIn.Application.ActiveSheet.cells(1, 1).select

        Dim startColumn As Integer

        Const columnSearchRow As Integer = 1


        ' If any error occurs in the scan, the remaining columns are not checked. The replacements
        ' below still run.
        Try
            Globals.ThisAddIn.Application.ActiveSheet.Cells.Select

            ' The scan runs right to left because deleting a column shifts only the columns to its
            ' right, and those have already been checked. For example, if columns 5 and 6 are
            ' headed Category1 and Category2, column 6 is removed first and column 5 is still in
            ' place when it is reached.
            For startColumn = 40 To 1 Step -1

                ' Convert.ToString turns an empty cell's Nothing value into a string, so the
                ' comparison does not fail. The later checks in this iteration read the same cell
                ' again after any delete.
                If Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(columnSearchRow, startColumn).Value) = "Category4" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(startColumn).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If


                If Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(columnSearchRow, startColumn).Value) = "Category3" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(startColumn).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If

                If Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(columnSearchRow, startColumn).Value) = "Category2" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(startColumn).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If

                If Convert.ToString(Globals.ThisAddIn.Application.ActiveSheet.Cells(columnSearchRow, startColumn).Value) = "Category1" Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(startColumn).Select
                    Globals.ThisAddIn.Application.Selection.Delete
                End If

            Next

        Catch ex As Exception

        End Try

        ' Selecting A1 resets the selection, which is still whole columns or the whole sheet after
        ' the scan.
        Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

        Try

            Dim s1 As String = Nothing
            Dim s2 As String = Nothing
            Dim s3 As String = Nothing
            Dim s4 As String = Nothing

            Try

                ' If indexing Ary_ListOfCC fails for this position, the empty Catch skips only
                ' this replacement.
                s1 = Ary_ListOfCC(0)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                ' XlLookAt.xlPart matches the token anywhere inside a cell, ignoring case. So
                ' "CostCentre1" also matches inside "CostCentre10" and leaves "0" after the name.
                ' If(s1, "") turns a Nothing entry into an empty string, which deletes the token.
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre1", Replacement:=If(s1, ""), _
                                                                        LookAt:=XlLookAt.xlPart, SearchOrder:= _
                                                                        XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                                        ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

            Catch

            End Try

            Try

                ' This is the same pattern for the second token. Each replacement has its own Try,
                ' so one failure does not block the others.
                s2 = Ary_ListOfCC(1)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre2", Replacement:=If(s2, ""), _
                                                                        LookAt:=XlLookAt.xlPart, SearchOrder:= _
                                                                        XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                                        ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

            Catch

            End Try

            Try

                s3 = Ary_ListOfCC(2)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre3", Replacement:=If(s3, ""), _
                                                                        LookAt:=XlLookAt.xlPart, SearchOrder:= _
                                                                        XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                                        ReplaceFormat:=False)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

            Catch

            End Try

            Try

                s4 = Ary_ListOfCC(3)
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select
                Globals.ThisAddIn.Application.ActiveSheet.Cells.Replace(What:="CostCentre4", Replacement:=If(s4, ""), _
                                                                        LookAt:=XlLookAt.xlPart, SearchOrder:= _
                                                                        XlSearchOrder.xlByRows, MatchCase:=False, SearchFormat:=False, _
                                                                        ReplaceFormat:=False)
                ' The selection is returned to A1 after the last replacement.
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select

            Catch

            End Try

        Catch

        End Try

    End Sub

End Class
