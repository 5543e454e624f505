' Removes unwanted columns from the active Excel sheet of the add-in. One routine deletes fully
' empty columns, another deletes columns whose only content is the row-1 heading, and a third
' deletes empty columns and then returns the selection to A1. Each one takes the column count of
' UsedRange as its start and walks leftward, and any error ends the pass silently.
Imports System
Imports System.Data.SqlClient
Imports System.Management

Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Core

Partial Public Class Frm_PayRoll_Transactions
    Inherits System.Windows.Forms.Form

#Region "Delete Column based on Heading"
    Private Sub TL_DeleteColumn()

        Try
            Dim intlastcolumn As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            ' Going right to left matters: deleting column 5 shifts columns 6 onward left, but
            ' those were already checked, so no column is skipped.
            For intcount As Long = intlastcolumn To 1 Step -1

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(intcount)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(intcount).EntireColumn.Delete()
                End If

            Next

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Delete Column based on  NO value"
    Private Sub TL_BlankColumn()

        Try
            Dim intlastcolumn As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            For intcount As Long = intlastcolumn To 1 Step -1
                ' A count of 1 means exactly one non-empty cell. The check below removes the
                ' column only if that cell is the row-1 heading, so a lone value lower down keeps
                ' it.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(intcount)) = 1 Then

                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, intcount).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(intcount).EntireColumn.Delete()
                    End If
                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Delete Blank Value in Employee Column"
    Private Sub Del_EmpCol()

        Try
            Dim intlastcolumn As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            For intcount As Long = intlastcolumn To 1 Step -1

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(intcount)) = 0 Then

                    Globals.ThisAddIn.Application.ActiveSheet.Columns(intcount).EntireColumn.Delete()

                End If
            Next

            ' After the deletions, the selection moves back to the top-left cell.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()

        Catch ex As Exception

        End Try

    End Sub
#End Region

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim obj As New Frm_TCAAT_TipOftheDay

        obj.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        obj.Dispose()
    End Sub

End Class
