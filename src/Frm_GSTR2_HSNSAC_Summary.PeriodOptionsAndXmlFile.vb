' Code behind a form's period options, its cancel action, and XML export cleanup. Choosing the
' custom period loads the active financial year's start and end before showing the date group, and
' the other option hides that group. Cancel closes the form and turns the host application's
' alerts and screen updating back on. XML text is rewritten to a fixed file without its UDF tag
' lines.
Imports System.IO

Partial Public Class Frm_GSTR2_HSNSAC_Summary
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged

        ' Only the checked case acts; unchecking does nothing, since the other button's handler
        ' runs at the same time.
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If

    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged

        If Rb_Custom.Checked = True Then

            ' The year bounds are loaded before the group becomes visible.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True

        End If
    End Sub

    ''' <summary>
    ''' Maps "01" to "12" onto three-letter names; any other input, such as "1" or "13", is returned
    ''' unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String

        Try
            If Num = "01" Then
                Return "Jan"
            ElseIf Num = "02" Then
                Return "Feb"
            ElseIf Num = "03" Then
                Return "Mar"
            ElseIf Num = "04" Then
                Return "Apr"
            ElseIf Num = "05" Then
                Return "May"
            ElseIf Num = "06" Then
                Return "Jun"
            ElseIf Num = "07" Then
                Return "Jul"
            ElseIf Num = "08" Then
                Return "Aug"
            ElseIf Num = "09" Then
                Return "Sep"
            ElseIf Num = "10" Then
                Return "Oct"
            ElseIf Num = "11" Then
                Return "Nov"
            ElseIf Num = "12" Then
                Return "Dec"
            End If
        Catch ex As Exception

        End Try
        Return Num

    End Function

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' A failed delete is ignored; WriteAllLines below overwrites the file anyway.
                If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            ' vbCrLf is listed first so a CRLF pair splits once instead of leaving an empty line.
            Dim Strings() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim MyList = New List(Of String)(Strings)

            ' Walking backwards keeps RemoveAt from shifting indices not yet visited; a whole line
            ' is dropped even if it also holds other tags.
            For x = (MyList.Count - 1) To 0 Step -1
                If MyList(x).Contains("<UDF:") = True Or MyList(x).Contains("</UDF:") = True Then
                    MyList.RemoveAt(x)
                End If
            Next
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", MyList)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs even when the release fails.
            GC.Collect()
        End Try
    End Sub

End Class
