' Deletes columns from the active sheet of the Excel host, scanning right to left from the last
' used column to column 1 so a deletion never shifts a column not yet checked. Two routines drop
' columns with no non-empty cells, and one drops columns whose only value is in row 1. Any
' exception ends that scan silently, leaving earlier deletions in place.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Tools.Ribbon
Partial Public Class Frm_TrialBalGroupItemwise
    Inherits System.Windows.Forms.Form

    Private Sub TL_DeleteColumn()
        Try
            ' The last used column is the first used column plus the count minus one, so a used
            ' range starting at column 3 with 4 columns scans from 6 down to 1.
            For iColumn As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn).EntireColumn.Delete
                End If
            Next
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub TL_BlankColumn()
        Try
            For iColumn As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn)) = 1 Then
                    ' A count of one plus a value in row 1 means the column holds nothing but that
                    ' top cell.
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, iColumn).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn).EntireColumn.Delete
                    End If
                End If
            Next
        Catch ex As System.Exception
        End Try
    End Sub
    Private Sub Del_EmpCol()
        Try
            For iColumn As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(iColumn).EntireColumn.Delete
                End If
            Next
        Catch ex As System.Exception
        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        ' The tip form is shown modally and disposed once it closes.
        Using frmTCAAT_Tip As New Frm_TCAAT_TipOftheDay
            frmTCAAT_Tip.ShowDialog()
        End Using
    End Sub

End Class
