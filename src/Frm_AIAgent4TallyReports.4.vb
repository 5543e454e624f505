Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Security.Cryptography

Partial Public Class Frm_AIAgent4TallyReports
    Inherits Form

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

        ' Only the exact strings "01" to "12" map to names; anything else, such as "1" or "13", is
        ' returned unchanged.
        Return Num

    End Function

    Private Sub releaseObject1(ByVal obj As Object)

        Try

            ' This throws for an object that is not a COM object, and the Catch swallows it.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing

        Catch ex As Exception
            obj = Nothing

        Finally

            ' This sits in Finally, so the collection runs even when the release fails.
            GC.Collect()

        End Try

    End Sub

End Class
