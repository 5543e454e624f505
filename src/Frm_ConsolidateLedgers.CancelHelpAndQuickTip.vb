' Handles the consolidate-ledgers form's Cancel, Help and Quick Tip buttons, and removes empty
' columns from the active Excel sheet. Cancel closes the form and turns Excel alerts and screen
' updating back on. Del_EmpCol deletes each column that has no non-blank cells.
Imports System.Windows.Forms
Imports Microsoft.Office.Interop.Excel
Imports WINCER_GRD
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Shell32
Imports System.Threading.Thread
Imports System.Security
Imports WINCER_PF.WinCer_PF_Class
Imports System.Data.OleDb

Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        ' Any error from ShowHelp is swallowed, so a missing help file shows nothing.
        Try
            System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "ConsolidateLedgers.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim QuickTipBox As New Frm_TCAAT_TipOftheDay
        QuickTipBox.ShowDialog()

    End Sub

    Private Sub Del_EmpCol()
        Try
            Dim j As Long
            Dim ColCount As Long 'Identifying column numbers which are empty 
            ColCount = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count
            ' Counting down keeps unchecked columns at their indexes. With 5 columns and column 3
            ' empty, deleting it shifts only the already-checked columns 4 and 5 left.
            For j = ColCount To 1 Step -1
                With Globals.ThisAddIn.Application.WorksheetFunction
                    If .CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(j)) = 0 Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(j).EntireColumn.Delete()
                    End If
                End With
            Next j
            ' Leaves cell A1 selected after the deletions.
            Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 1).Select()
        Catch : End Try
    End Sub

End Class
