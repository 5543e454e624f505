' Helper routines for a form that tidy the active Excel worksheet through the add-in's application
' object. They turn a two-digit month string into a short month name and release COM references.
' They also delete blank rows and columns whose header cell is empty, and replace the sheet with a
' "No Records Found" notice, then save, when rows 2 and 3 show no data. Each worksheet routine
' acts on whichever sheet is active, so callers must activate the target sheet first. EmpRow ends
' the progress bar on success and on error, while Delete_EmptyColumns leaves DisplayAlerts and
' ScreenUpdating switched off.
Imports System.Security
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports T_CAAT.GlobalVariable1
Imports Microsoft.Office.Interop.Excel
Imports T_CAAT.MasterEntryValidation
Imports WINCER_GRD
Imports WINCER_GRD.App_Code
Imports WINCER_PF.PivotTable
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Net.Mail

Partial Public Class Frm_LedgerScrutiny_3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps "01" to "12" onto three-letter month names; any other input, such as "1" without a
    ''' leading zero, falls through and is returned unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num
    End Function

    ''' <summary>
    ''' Garbage collection runs whether or not the release succeeds; setting obj to Nothing clears
    ''' only this ByVal copy, not the caller's variable.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try

            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing

        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub EmpRow()
        Try
            ' The last used row is the first used row plus the used row count minus one, so a used
            ' range starting at row 3 with 10 rows gives row 12.
            Dim iRowCount As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1

            ' Walks bottom to top so deleting a row doesn't shift rows that are still to be
            ' checked.
            For iCount As Long = iRowCount To 1 Step -1
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Rows(iCount)) = 0) Then
                    Globals.ThisAddIn.Application.ActiveSheet.Rows(iCount).EntireRow.Delete()
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndProgressBar()

        Catch ex As Exception
            EndProgressBar()
        End Try
    End Sub

    Private Sub Delete_EmptyColumns()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Globals.ThisAddIn.Application.ScreenUpdating = False

        Dim ColCount As Integer = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.count

        ' Goes right to left so deletions don't shift columns still to be checked. Starting at
        ' ColCount includes the last used column.
        For intColumnCount As Integer = ColCount To 1 Step -1
            ' Only the header cell in row 1 is tested, so a column with data beneath an empty
            ' header is still deleted.
            If (Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intColumnCount).Value = "") Then
                Globals.ThisAddIn.Application.ActiveSheet.Cells(1, intColumnCount).EntireColumn.Delete()
            End If
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        Next
    End Sub

    Private Sub CheckRecordsAvailableOrNot()
        Globals.ThisAddIn.Application.DisplayAlerts = False
        ' The sheet counts as empty only when columns A and B of rows 2 and 3 are all blank; data
        ' elsewhere is not checked.
        If (Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(2, 2).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 1).Value = Nothing And Globals.ThisAddIn.Application.ActiveSheet.Cells(3, 2).Value = Nothing) Then
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1:XFD1048576").Select()
            Globals.ThisAddIn.Application.Selection.ClearContents()
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Value = "No Records Found"
            Globals.ThisAddIn.Application.ActiveSheet.Columns.Autofit()
            Globals.ThisAddIn.Application.ActiveSheet.Columns("B:B").Select()
            Globals.ThisAddIn.Application.ActiveSheet.Range(Globals.ThisAddIn.Application.Selection, Globals.ThisAddIn.Application.Selection.End(XlDirection.xlToRight)).Select()
            Globals.ThisAddIn.Application.Selection.Delete(Shift:=XlDirection.xlToLeft)
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.ActiveSheet.Range("A1").Select()
        End If
    End Sub
End Class
