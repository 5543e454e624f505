' Support routines for the negative ledger form: closing the form, turning two-digit month strings
' into short month names, writing a fixed XML file under GlobalVariable1.pfFolderPath with every
' UDF-tagged line removed, and releasing COM objects.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class Frm_NegativeLedger
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Only the exact strings "01" to "12" are mapped, so "07" gives "Jul" while "7" or "13" comes
    ''' back unchanged.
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
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' A failed delete is swallowed here, so WriteAllLines below still tries to
                ' overwrite the file.
                If File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first, so a CRLF pair splits as one separator rather than leaving
            ' an empty line.
            Dim arr As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim XmlList As List(Of String) = New List(Of String)(arr)

            ' Walking backward keeps RemoveAt from shifting lines that have not been checked yet.
            For i As Integer = XmlList.Count - 1 To 0 Step -1
                If XmlList(i).Contains("<UDF:") Or XmlList(i).Contains("</UDF:") Then
                    ' The whole line is dropped, including any other content that shares a line
                    ' with a UDF tag.
                    XmlList.RemoveAt(i)
                End If
            Next

            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", XmlList)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Try
                ' obj is passed ByVal, so clearing it affects only this local copy.
                Marshal.ReleaseComObject(obj)
                obj = Nothing
            Catch ex As Exception
                obj = Nothing
            End Try
        Finally
            ' Collection runs even when the release call throws.
            GC.Collect()
        End Try
    End Sub

End Class
