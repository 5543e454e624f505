' Holds helpers that close the form, turn a two-digit month string into a three-letter
' abbreviation, write an XML string to a fixed file under pfFolderPath with the UDF tag lines
' dropped, and release a COM object.
Imports System.IO

Partial Public Class Frm_Cashwithdraw
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only exact two-digit text matches, so "03" gives "Mar" while "3" or "13" comes back
    ''' unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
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
        Dim arrLines As String()
        Dim listLines As List(Of String)

        Try
            ' A failed delete is ignored, since WriteAllLines overwrites the file anyway.
            Try
                'delete file if previously exist
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
            Catch ex As Exception

            End Try

            'split the string into array
            arrLines = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            'convert array to list
            listLines = New List(Of String)(arrLines)

            ' Walking backwards keeps RemoveAt from shifting indexes not yet checked.
            For i As Integer = listLines.Count - 1 To 0 Step -1
                If (listLines(i).Contains("<UDF:") Or listLines(i).Contains("</UDF:")) Then listLines.RemoveAt(i)
            Next
            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", listLines)
        Catch ex As Exception
            ' Split or write errors reach the caller.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Any failure is swallowed, and a full garbage collection runs every time.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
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
