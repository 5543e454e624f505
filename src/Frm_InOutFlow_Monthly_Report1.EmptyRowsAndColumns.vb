' Deletes blank rows and columns from Excel's active worksheet through the add-in's Application
' object, using the COUNTA worksheet function to test each whole row or column. Every routine
' scans from its last index back to 1, so a deletion only shifts rows or columns that have already
' been checked. EmpRow calls GlobalVariable1.EndPrb whether or not an error occurs, while the
' column routines silently swallow exceptions.
Imports System.Data.OleDb
Imports WINCER_PF.FlxConst
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop
Imports System.NumberFormatInfo

Partial Public Class Frm_InOutFlow_Monthly_Report1
    Inherits System.Windows.Forms.Form

    Private Sub EmpRow()
        Try
            ' Last used row is the used range's first row plus its row count minus one, so a used
            ' range starting at row 3 with 10 rows gives 12.
            Dim LastRowNum As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            For r As Long = LastRowNum To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(r)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(r).entirerow.delete()
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            ' EndPrb is called here too, so it runs even when the scan fails partway.
            GlobalVariable1.EndPrb()
        End Try
    End Sub
    Private Sub EmpCol()
        Try
            ' Takes only the column count, not the used range's starting column, so a used range
            ' covering columns 3 to 7 makes the scan start at column 5.
            Dim LastColNum As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For C As Long = LastColNum To 1 Step -1
                ' Together with the next check, a column is deleted only when its single non-empty
                ' cell is in row 1, such as a heading with nothing under it.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(C)) = 1 Then
                    If Not Globals.ThisAddIn.Application.ActiveSheet.cells(1, C).value Is Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(C).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Del_EmpCol()
        Try
            Dim LastColNum As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For C As Long = LastColNum To 1 Step -1
                ' Only columns with no non-empty cell at all are removed.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(C)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(C).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub TL_DeleteColumn()
        Try
            Dim LastColNum As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            For C As Long = LastColNum To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(C)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(C).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
End Class
