' Supports the sales register form with standalone helpers: closing the form while turning Excel
' screen updating and alerts back on, turning two-digit month strings into short names, writing an
' XML string to test_Db.XML under the WINCER\T_CAAT folder without its UDF and CLASSNAME lines,
' turning column numbers into letters, and releasing COM objects. None of these methods calls
' another, and only GetNewXMLFile touches files.
Imports System.IO

Partial Public Class Frm_SalesReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The close comes first, and then both Excel switches are turned back on, because the
    ''' trendline flow turns them off and might otherwise leave them off.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Function getMonthName(Num As String) As String
        Try
            ' Only zero-padded two-digit months match, so "1" comes back unchanged.
            If Num = "01" Then Return "Jan"
            If Num = "02" Then Return "Feb"
            If Num = "03" Then Return "Mar"
            If Num = "04" Then Return "Apr"
            If Num = "05" Then Return "May"
            If Num = "06" Then Return "Jun"
            If Num = "07" Then Return "Jul"
            If Num = "08" Then Return "Aug"
            If Num = "09" Then Return "Sep"
            If Num = "10" Then Return "Oct"
            If Num = "11" Then Return "Nov"
            If Num = "12" Then Return "Dec"
        Catch ex As Exception
        End Try
        Return Num
    End Function
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' A failed delete is swallowed by this inner Try, so a stale file does not stop
                ' the write below, which replaces the file anyway.
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' CRLF is listed first, so a Windows line ending splits once and does not leave an
            ' empty extra line.
            Dim lines = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim templist As New List(Of String)(lines)

            ' Walk backwards so RemoveAt does not shift lines that are still to be checked.
            For i As Integer = templist.Count - 1 To 0 Step -1
                ' The whole line is dropped when the text appears anywhere in it, so other content
                ' on that line is lost too.
                If templist.Item(i).Contains("<UDF:") Or templist.Item(i).Contains("</UDF:") Then
                    templist.RemoveAt(i)
                ElseIf templist.Item(i).Contains("CLASSNAME") Or templist.Item(i).Contains("/CLASSNAME") Then
                    templist.RemoveAt(i)
                End If
            Next

            ' Any error from here or from the split is rethrown to the caller, unlike the delete
            ' failure above.
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", templist)
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Private Function ConvertToLetter(ByVal num As Integer) As String
        ' Shifted to zero-based, so column 1 becomes 0 and maps to Chr(65), "A".
        num = num - 1
        ' Only columns 1 to 702 ("A" to "ZZ") are mapped, and anything else returns "-".
        If num < 0 Or num >= 702 Then
            Return "-"
        Else
            If num < 26 Then
                Return Chr(num + 65)
            Else
                ' One-based column to letters, for example 28 gives 27, then 27 \ 26 = 1 gives "A"
                ' and 27 Mod 26 = 1 gives "B", so "AB".
                Return Chr((num \ 26) + 64) & Chr((num Mod 26) + 65)
            End If
        End If
    End Function
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this clears only the local copy and the caller's reference
            ' is left as it was.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub
End Class
