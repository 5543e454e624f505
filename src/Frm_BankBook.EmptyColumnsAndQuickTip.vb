' Adds two handlers to the bank book form: one deletes blank columns from the active Excel sheet,
' the other opens the tip-of-the-day dialog.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel
Imports T_CAAT.CustomTabControl.CustomTabControl
Imports System.Net.Mail
Imports PRISAREX_GRD
Imports Microsoft.Office.Tools.Excel
Imports Microsoft.Office.Interop

Partial Public Class Frm_BankBook
    Inherits System.Windows.Forms.Form

    Private Sub Del_EmpCol()
        Try
            Dim intColNew As Long
            Dim i_col As Long
            intColNew = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count

            ' Walks from right to left so that deleting a column does not shift the columns still
            ' to be checked.
            For i_col = intColNew To 1 Step -1

                ' CountA counts non-empty cells, so zero means the whole column is blank.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i_col)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i_col).EntireColumn.Delete
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim frm As Frm_TCAAT_TipOftheDay
        frm = New Frm_TCAAT_TipOftheDay
        ' ShowDialog opens the form modally, blocking this form until the tip form closes.
        frm.ShowDialog()
    End Sub
End Class
