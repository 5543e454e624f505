' Holds helpers for the purchase register form: one turns a two-digit month string into a
' three-letter abbreviation, one rewrites an XML reply to a fixed file under
' GlobalVariable1.pfFolderPath after stripping some lines, one turns a column number into
' spreadsheet-style letters, and one releases a COM object.
Partial Public Class Frm_PurcReg_Basic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only exact zero-padded strings "01" to "12" match, so "1" or "13" is returned unchanged.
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
            ' A failed delete is ignored; WriteAllLines below overwrites the file anyway.
            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' vbCrLf is listed first so a Windows line break splits once, not into an extra empty
            ' line.
            Dim Arr() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim XmlList As New List(Of String)(Arr)

            ' Walks backward so RemoveAt never shifts an index still to be visited.
            For lst As Integer = XmlList.Count - 1 To 0 Step -1
                If XmlList(lst).Contains("<UDF:") = True Or XmlList(lst).Contains("</UDF:") = True Then
                    XmlList.RemoveAt(lst)
                ElseIf XmlList(lst).Contains("CLASSNAME") = True Or XmlList(lst).Contains("/CLASSNAME") = True Then
                    XmlList.RemoveAt(lst)
                End If
            Next

            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", XmlList)


        Catch ex As Exception
            ' The caller would otherwise load a missing or stale file as if it were this reply.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Maps 1 to 702 onto A to ZZ, e.g. 28 becomes 27, 27\26=1 gives "A", 27 Mod 26=1 gives "B", so
    ''' "AB"; anything outside returns "-".
    ''' </summary>
    Private Function ConvertToLetter(ByVal num As Integer) As String
        num = num - 1
        If num < 0 Or num >= 702 Then
            Return "-"
        Else
            If (num < 26) Then
                Return CStr(Chr(num + 65))
            Else
                Return CStr(Chr(num \ 26 + 64)) + CStr(Chr(num Mod 26 + 65))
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
            GC.Collect()
        End Try
    End Sub

End Class
