' Handles the statistics form's cancel and help buttons and supplies helpers for exporting grid
' data. Cancel closes the form and turns the host application's alerts and screen updating back
' on, while help opens a topic and ignores any failure. The export helper rewrites test_Db.XML
' under pfFolderPath from an XML string with its UDF tag lines dropped, and a COM release helper
' frees interop objects.
Partial Public Class Frm_UserStatistics
    Inherits System.Windows.Forms.Form

#Region "Command Button Events"

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "AllUsers.html")
        Catch ex As Exception
        End Try
    End Sub
#End Region
    Private Function getMonthName(ByVal Num As String) As String
        Try
            ' Only exact two-digit strings match, so "03" gives "Mar" but "3" or "13" falls
            ' through and is returned unchanged.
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
#Region "Export Grid Data To Excel File"
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' A failed delete is ignored here, so only the write below can make the export
                ' throw.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' CRLF is listed first so a Windows line break counts as one separator instead of
            ' leaving an empty line between CR and LF.
            Dim words = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(words)
            ' Walks backwards so RemoveAt never shifts an unvisited line into the current index.
            For i = list.Count - 1 To 0 Step -1
                ' The whole line goes, including anything else written on it beside the UDF tag.
                If list(i).Contains("<UDF:") Or list(i).Contains("</UDF:") Then
                    list.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines((pfFolderPath & "\WINCER\T_CAAT\test_Db.XML"), list)
        Catch ex As Exception
            ' Write errors reach the caller with their original stack.
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub

#End Region

End Class
