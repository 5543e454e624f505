' Removes every entirely blank column from the add-in's active Excel sheet, and opens the
' tip-of-the-day dialog when the quick-tip button is clicked.
Option Explicit On
Imports System.IO.File
Imports Microsoft.Office.Interop
Imports WINCER_GRD
Imports Microsoft.Office.Interop.Excel
Imports ExcelDataReader
Imports System.Data.OleDb
Imports System.Security.Policy
Imports System.ServiceProcess
Imports System.Runtime.Intrinsic
Imports System.Security.AccessControl
Imports System.Data.SqlClient
Imports System.Deployment.Application
Imports System.Net.Http.Headers
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class Frm_BankSummary
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------
    ' Delete Empty Column - Excel
    '----------------------------------------------------------
    Private Sub Del_EmpCol()
        Try

            Dim UsedColumn4 As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' The last used column index is the used range's first column plus its width minus
            ' one, so a range starting at column 3 with 4 columns ends at column 6.
            Dim UsedColumn4count As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + UsedColumn4 - 1
            ' Walks right to left so that deleting a column does not shift the columns still to be
            ' checked.
            For i = UsedColumn4count To 1 Step -1

                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then

                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete()
                End If
            Next

        Catch ex As Exception
        End Try



    End Sub


    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click

        Dim frm As New Frm_TCAAT_TipOftheDay
        frm.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
        frm.Dispose()
    End Sub


    End Class
