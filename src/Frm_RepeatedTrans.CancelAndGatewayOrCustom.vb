' Supports the repeated-transaction form in the Excel add-in. It turns column numbers into Excel
' letters, releases COM objects, and shows the custom options group only when the custom choice is
' picked. On cancel it turns Excel's screen updating and alerts back on.
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Partial Public Class Frm_RepeatedTrans
    Inherits System.Windows.Forms.Form

    Private Function ConvertToLetter(ByVal num As Integer) As String
        ' Shifts the number to zero-based so that 1 maps to "A". Inputs outside 1 to 702 (columns
        ' A to ZZ) give "-". Example: 28 becomes 27, which gives Chr(1+64)="A" and Chr(1+65)="B",
        ' so "AB".
        num = num - 1
        If num < 0 Or num >= 702 Then
            ConvertToLetter = "-"
        Else
            If num < 26 Then
                ConvertToLetter = Chr(num + 65)
            Else
                ConvertToLetter = Chr(num \ 26 + 64) & Chr(num Mod 26 + 65)
            End If
        End If
    End Function

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' A failed release is swallowed, and a garbage collection runs in either case.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            ' GroupBox4 stays hidden for the gateway choice.
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GroupBox4.Visible = True
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
End Class
