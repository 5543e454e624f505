' Form-side helpers and event handlers: one converts a column number to letters and one releases a
' COM object. The Tally Gateway and Custom radio buttons hide or show GroupBox4. Cancel closes the
' form and turns screen updating and alerts back on in the host application.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel


Imports WINCER_PF.Comp_Functions
Imports Microsoft.Office.Interop.Word
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_Tab.CustomTabControl
Imports WINCER_GRD


Imports Microsoft.Win32.TaskScheduler
Partial Public Class Frm_TCAATRSF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a 1-based column number to letters and returns "-" outside 1..702. For example, 28
    ''' becomes 27 after the decrement, giving Chr(1+64)&amp;Chr(1+65) = "AB"; 702 gives "ZZ".
    ''' </summary>
    Private Function ConvertToLetter(num As Integer) As String
        num = num - 1
        If ((num < 0) Or (num >= 702)) Then
            Return "-"
        Else
            If (num < 26) Then
                Return Chr(num + 65)
            Else
                Return Chr((num \ 26) + 64) & Chr((num Mod 26) + 65)
            End If
        End If
    End Function
    Private Sub releaseObject1(obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release threw.
            GC.Collect()
        End Try
    End Sub
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' Acts only on the button being checked, so the paired handler on the other button drives
        ' the opposite state.
        If Rb_TallyGateway.Checked Then
            Me.GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked Then
            Me.GroupBox4.Visible = True
        End If
    End Sub


    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' These run after Close returns.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True



    End Sub

End Class
