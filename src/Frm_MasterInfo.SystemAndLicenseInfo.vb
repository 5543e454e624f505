' Builds a system-info or license-info form, has it fill its grid, then releases it with Close if
' the grid is empty and Dispose otherwise.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports System.Drawing.Drawing2D
Imports Excel = Microsoft.Office.Interop.Excel

Partial Public Class Frm_MasterInfo
    Inherits System.Windows.Forms.Form

    Public Sub SystemInfo()
        Try
            Dim Frm_SysInfo As New Frm_SysInfo
            Frm_SysInfo.SysInfo()
            If Frm_SysInfo.DGV_SysInfo.Rows.Count = 0 Then
                Frm_SysInfo.Close()
            Else
                Frm_SysInfo.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub LicenseInfo()
        ' Exceptions from building or filling the form are caught and dropped, so callers see no
        ' failure.
        Try
            Dim Frm_LicInfo As New Frm_LicInfo
            Frm_LicInfo.LicInfo()
            If Frm_LicInfo.DGV_LicInfo.Rows.Count = 0 Then
                Frm_LicInfo.Close()
            Else
                Frm_LicInfo.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
