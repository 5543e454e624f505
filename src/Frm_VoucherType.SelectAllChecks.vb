' Copies the state of each "select all" checkbox onto the filter checkboxes it controls. The
' master box drives all six paired filters plus Chk_AllVoucherTypes, and each group box drives
' only its own pair. The help button opens the VoucherTypes.html topic.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.ApplicationServices

Partial Public Class Frm_VoucherType
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This handles Click, not CheckedChanged, so setting Checked from code does not re-enter these
    ''' handlers, and the group select-all boxes keep their state.
    ''' </summary>
    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click

        If Chk_SelectAll.Checked = True Then
            Chk_Automatic.Checked = True
            Chk_Manual.Checked = True
            Chk_Yes.Checked = True
            Chk_No.Checked = True
            Chk_Equal.Checked = True
            Chk_Greater.Checked = True
            Chk_AllVoucherTypes.Checked = True
        Else
            ' Unchecking the master clears every individual choice, including ones made before it
            ' was checked.
            Chk_Automatic.Checked = False
            Chk_Manual.Checked = False
            Chk_Yes.Checked = False
            Chk_No.Checked = False
            Chk_Equal.Checked = False
            Chk_Greater.Checked = False
            Chk_AllVoucherTypes.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' This follows the same pattern, limited to the Automatic/Manual pair, and leaves the master
    ''' box untouched.
    ''' </summary>
    Private Sub Chk_NumMethod_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_NumMethod_SelectAll.Click
        If Chk_NumMethod_SelectAll.Checked = True Then
            Chk_Automatic.Checked = True
            Chk_Manual.Checked = True
        Else
            Chk_Automatic.Checked = False
            Chk_Manual.Checked = False
        End If
    End Sub
    Private Sub Chk_LedStk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_LedStk_SelectAll.Click
        If Chk_LedStk_SelectAll.Checked = True Then
            Chk_Yes.Checked = True
            Chk_No.Checked = True
        Else
            Chk_Yes.Checked = False
            Chk_No.Checked = False
        End If
    End Sub

    Private Sub Chk_TotalVch_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_TotalVch_SelectAll.Click
        If Chk_TotalVch_SelectAll.Checked = True Then
            Chk_Equal.Checked = True
            Chk_Greater.Checked = True
        Else
            Chk_Equal.Checked = False
            Chk_Greater.Checked = False
        End If
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        ' Any failure opening TCAAT_gReHelpFile is swallowed, so the form stays usable but the
        ' user sees no message.
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "VoucherTypes.html")
        Catch ex As Exception

        End Try
    End Sub

End Class
