' Lays out the import form on load and scans the active Excel workbook to decide whether the Alter
' option starts checked. The Load handler reads the shared flags e2TPro_Click and ValidateOrImport
' to pick visible groups, then returns focus to the form. CheckIfTemplateForAlterOption walks
' every worksheet and checks rb_Alter when any sheet qualifies.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports WINCER_GRD
Partial Public Class Frm_importIntegratedMasters
    Inherits System.Windows.Forms.Form

    Private Sub Frm_importIntegratedMasters_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' When e2TPro_Click is "Yes", attendance is unchecked and hidden so it cannot be chosen.
        If e2TPro_Click = "Yes" Then
            chk_Attendance.Checked = False
            chk_Attendance.Visible = False
        End If

        ' Any other value leaves the designer's visibility unchanged.
        If ValidateOrImport = "Validate" Then
            QuickTip = "Masters"
            grp_Import.Visible = False
            grp_Validate.Visible = True
            chk_indexSheets.Visible = True
            grp_SelectType.Visible = True

        ElseIf ValidateOrImport = "Import" Then
            QuickTip = "Masters"
            grp_Import.Visible = True
            grp_Validate.Visible = False
            chk_indexSheets.Visible = False
            grp_SelectType.Visible = False
        End If

        Try
            ' Failing to find an Excel window is ignored.
            AppActivate("Microsoft excel")
        Catch ex As Exception

        End Try
        Me.Focus()


    End Sub
    Sub CheckIfTemplateForAlterOption()

        Try

            ' Both exit paths turn alerts and redraw back on.
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ScreenUpdating = False
            Dim Sheet_Count As Integer = 1
            Sheet_Count = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Count
            For i As Integer = 1 To Sheet_Count

                Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(i).Select

                Dim CountList As Integer = 1
                CountList = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Rows.Count

                If CountList > 1 Then
                    Try
                        Dim w As String = Globals.ThisAddIn.Application.ActiveSheet.Cells(1, 2).Value
                        ' Case-sensitive match; an empty B1 leaves w Nothing, so Contains throws
                        ' and the sheet is skipped. rb_Alter is only ever set, never cleared.
                        If w.Contains("New") Then
                            rb_Alter.Checked = True
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
            ' Leaves the user on the first sheet.
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True
        Catch ex As Exception
            Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets(1).Activate()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            Globals.ThisAddIn.Application.ScreenUpdating = True

        End Try

    End Sub


End Class
