' Maps two-digit month numbers to short names, writes an XML string to a fixed file under
' pfFolderPath with every line holding a UDF tag removed, and releases COM objects. The three
' helpers are independent.
Imports System.IO
Partial Public Class Frm_GeneralInfo
    Inherits Form

    ''' <summary>
    ''' Only the exact strings "01" to "12" map, so "1" or "13" comes back unchanged.
    ''' </summary>
    Private Function getMonthName(Num As String) As String
        Try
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
                ' A failed delete is swallowed so the write below still runs.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' Listing CRLF first keeps a Windows line break from producing an extra empty line.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim result As List(Of String) = New List(Of String)(lines)

            ' Walking backwards lets RemoveAt drop lines without shifting indices not yet checked.
            For i As Integer = result.Count - 1 To 0 Step -1

                If result(i).Contains("<UDF:") = True Or result(i).Contains("</UDF:") = True Then
                    result.RemoveAt(i)
                End If
            Next

            ' Any failure while splitting or writing is swallowed, so the caller gets no signal.
            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML", result)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' The collection runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub
End Class
