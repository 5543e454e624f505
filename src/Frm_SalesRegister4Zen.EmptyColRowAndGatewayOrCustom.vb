' Deletes header-only columns and fully empty rows from the active Excel sheet, and shows or hides
' the custom voucher group as the radio buttons change. Both clean-up loops walk from the last
' used index down to 1, so a deletion never shifts an index that is still to be visited.
Imports System.Data.OleDb
Imports Logic4ZenDesk
Imports Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices.RuntimeHelpers
Imports System.Drawing.Drawing2D
Partial Public Class Frm_SalesRegister4Zen
    Inherits System.Windows.Forms.Form

#Region "COL REMOVE "
    Private Sub EmpCol()
        Try
            ' The last used column is the used range's first column plus its width minus one; for
            ' a used range of C1:F10 that is 3 + 4 - 1 = 6.
            Dim TotalColCount As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            Dim I As Long
            For I = TotalColCount To 1 Step -1
                ' A count of exactly 1, with row 1 filled, means the header is the column's only
                ' non-empty cell.
                If (Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(I))) = 1 Then

                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, I).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(I).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, unlike EmpRow.
            MessageBox.Show(ex.Message, "T-CAAT", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike EmpCol, this deletes rows only when CountA is 0.
    ''' </summary>
    Private Sub EmpRow()
        Try
            StartPrB()
            Dim TotalRowCount As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            Dim I As Long
            For I = TotalRowCount To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(I)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(I).entirerow.delete
                End If
            Next
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.DisplayAlerts = True
          
            EndPrb()
        Catch ex As Exception
            ' EndPrb runs on the failure path too, so the progress bar is closed before the
            ' exception goes to the caller.
            EndPrb()
            Throw
        End Try
       
    End Sub
#End Region
    Private Sub Rb_TallyGateway_Vch_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway_Vch.CheckedChanged
        ' Only checking this button hides the group; unchecking the custom button does not hide
        ' it.
        If Rb_TallyGateway_Vch.Checked = True Then
            Grp_CustomVch.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_Vch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Custom_Vch.CheckedChanged
        If Rb_Custom_Vch.Checked = True Then
            ' The financial-year start and end are fetched before the custom group becomes
            ' visible.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            Grp_CustomVch.Visible = True
        End If
    End Sub

End Class
