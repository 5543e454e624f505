' Clean up the active Excel sheet by deleting blank rows and columns, or columns that hold only a
' row-1 header, by looping backwards over the used range. The form also shows or hides its
' voucher-type choices from a radio button and opens a tip dialog. Errors from any cleanup are
' swallowed.
Imports System
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.SqlClient
Imports System.Management
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms
Imports System.Net.Http
Imports Newtonsoft.Json
Partial Public Class Frm_BillWiseTrans
    Inherits System.Windows.Forms.Form

    Private Sub EmpCol()
        Try
            ' Walking from the last counted column back to 1 keeps deletions from shifting columns
            ' not yet visited.
            For Col As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                ' A count of exactly one non-empty cell, with that cell in row 1, means the column
                ' holds only its header.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Col)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Col).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub EmpRow()
        Try
            ' Last used row is the first row plus the row count minus one: a range starting at row
            ' 3 with 10 rows ends at row 12.
            For i As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                End If
            Next
            ' EndPrb runs on both the success and the exception paths.
            GlobalVariable1.EndPrb()
        Catch ex As Exception
            GlobalVariable1.EndPrb()
        End Try
    End Sub

    Private Sub Rb_AllVch_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_AllVch.CheckedChanged
        ' Choosing all vouchers hides the individual voucher-type list and its select-all box;
        ' clearing it shows them again.
        If Rb_AllVch.Checked = True Then
            Chk_VoucherType.Visible = False
            Chk_Trans_SelectAll.Visible = False
        ElseIf Rb_AllVch.Checked = False Then
            Chk_VoucherType.Visible = True
            Chk_Trans_SelectAll.Visible = True
        End If
    End Sub
    Private Sub Del_EmpCol()
        ' DisplayAlerts is switched off before deleting so Excel raises no prompts, and is not
        ' turned back on here.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            For Col As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                ' Only columns with no non-empty cells at all are removed.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Col)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(Col).EntireColumn.Delete()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Delete_EmpCol()
        ' Same header-only rule as EmpCol, but with Excel alerts switched off first.
        Globals.ThisAddIn.Application.DisplayAlerts = False
        Try
            For Col As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(Col)) = 1 Then
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, Col).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(Col).EntireColumn.Delete()
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim F_Obj As New Frm_TCAAT_TipOftheDay
        ' ShowDialog blocks until the tip form closes, then the form is disposed.
        F_Obj.ShowDialog()
        F_Obj.Dispose()
    End Sub
End Class
