' Handles checkbox toggles that mirror the select-all box onto Chk_Ext_VchType and switch a
' primary-group filter on or off, recording its state in DB_PriGrp_Status; a helper releases a COM
' object.
Imports System.Data.SqlClient

Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports System.Math
Imports System.Net.Mail
Imports WINCER_GRD.BDS
Imports WINCER_GRD.GMS
Imports WINCER_PF
Imports WINCER_Tab.CustomTabControl
Partial Public Class Frm_ConsolidateLedgers
    Inherits System.Windows.Forms.Form

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release succeeded, so every call forces a garbage
            ' collection.
            GC.Collect()
        End Try
    End Sub
    Private Sub Chk_Ext_SelectAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Chk_Ext_SelectAll.CheckedChanged
        Try
            If Chk_Ext_SelectAll.Checked = True Then
                ' Exceptions from either branch are swallowed without notice.
                SelectAll(Chk_Ext_VchType)
            Else
                UnSelectAll(Chk_Ext_VchType)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Chk_PrimaryGroup_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Chk_PrimaryGroup.CheckedChanged
        Try
            If Chk_PrimaryGroup.Checked = True Then
                Cb_PrimaryGroupList.Visible = True
                LoadPrimaryGroup()
                ' Choosing a primary group clears the Group, Ledger and Containing radio buttons.
                Rb_Group.Checked = False
                Rb_Ledger.Checked = False
                Rb_Containing.Checked = False
                ' The status is stored as the text "True" or "False", not as a Boolean.
                DB_PriGrp_Status = "True"
            ElseIf Chk_PrimaryGroup.Checked = False Then
                Cb_PrimaryGroupList.Visible = False
                DB_PriGrp_Status = "False"
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
