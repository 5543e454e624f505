' Removes empty columns from the active worksheet of the add-in's Excel application and keeps the
' form's option controls consistent with each other. When one option changes, its event handler
' unchecks, or re-checks, the related checkboxes and radio buttons.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.IO.Path
Imports System.Security.AccessControl
Imports WINCER_PF.Painter
Imports Newtonsoft.Json
Imports System.Environment
Imports System.Text.Encoding
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports Microsoft.Office.Core
Imports WINCER_GRD.WINCER_GRD
Imports T_CAAT.Utils
Imports System.Windows.Forms.VisualStyles
Imports itextsharp.text.pdf
Imports itextsharp.text
Imports Microsoft.Office.Interop.Excel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Tools.Excel
Imports DS = System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Runtime.CompilerServices

Partial Public Class Frm_AuditSummaries
    Inherits System.Windows.Forms.Form

    Private Sub TL_DeleteColumn()
        Try
            Dim Lon_i As Long
            ' The loop runs from the used-range column count down to 1, so a deletion only shifts
            ' columns that were already checked. For example, with 5 columns and column 3 empty,
            ' columns 4 and 5 slide left only after both have been tested.
            For Lon_i = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1 ' loop in each column

                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Lon_i))) = 0 Then 'check if column is empty
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Lon_i).EntireColumn.Delete
                End If

            Next Lon_i

        Catch ex As Exception

        End Try
    End Sub
    Private Sub Chk_JournalRegisterColumnar_CheckedChanged(sender As Object, e As EventArgs) Handles Chk_JournalRegisterColumnar.CheckedChanged
        ' Columnar journal register and the Parent and Primary Group options are kept opposite:
        ' checking it clears both, and unchecking it sets both.
        If Chk_JournalRegisterColumnar.Checked = True Then
            Chk_Parent.Checked = False
            Chk_PrimaryGroup.Checked = False
        ElseIf Chk_JournalRegisterColumnar.Checked = False Then
            Chk_Parent.Checked = True
            Chk_PrimaryGroup.Checked = True
        End If

    End Sub
    Private Sub Rb_MonthlySummaryAllLedgers_CheckedChanged(sender As Object, e As EventArgs)
        ' Choosing all ledgers clears the revenue and expense negative-balance options.
        If Rb_MonthlySummaryAllLedgers.Checked = True Then
            Rb_NegativeBalances4Revenue.Checked = False
            Rb_NegativeBalances4Expenses.Checked = False

        End If
    End Sub
    Private Sub Rb_RevenueLedger_Monthly_CheckedChanged(sender As Object, e As EventArgs)
        ' Choosing revenue clears the all-ledgers and expense negative-balance options.
        If Rb_RevenueLedger_Monthly.Checked = True Then
            Rb_NegativeBalances4All.Checked = False
            Rb_NegativeBalances4Expenses.Checked = False
        End If
    End Sub
    Private Sub Rb_MonthlySummaryExpLedgers_CheckedChanged(sender As Object, e As EventArgs)
        ' Choosing expenses clears the all-ledgers and revenue negative-balance options.
        If Rb_MonthlySummaryExpLedgers.Checked = True Then
            Rb_NegativeBalances4All.Checked = False
            Rb_NegativeBalances4Revenue.Checked = False
        End If
    End Sub
    Private Sub Rb_InventoryTransactions_CheckedChanged(sender As Object, e As EventArgs)
        ' Choosing inventory transactions clears all three negative-balance options.
        If Rb_InventoryTransactions.Checked = True Then
            Rb_NegativeBalances4All.Checked = False
            Rb_NegativeBalances4Revenue.Checked = False
            Rb_NegativeBalances4Expenses.Checked = False
        End If
    End Sub
End Class
