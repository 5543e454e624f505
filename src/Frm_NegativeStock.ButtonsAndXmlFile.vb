' Holds the form's button handlers, a month-number lookup, and helpers for the XML file and COM
' objects. OK runs NegativeStock and Cancel closes the form. GetNewXMLFile replaces test_Db.XML
' under pfFolderPath with the given XML text, minus every line that carries a UDF tag.
' releaseObject1 frees a COM object and forces a garbage collection.
Imports System.IO
Imports PRISAREX_GRD
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Partial Public Class Frm_NegativeStock
    Inherits System.Windows.Forms.Form

    ' The year the request in NegativeStock1 starts from (01-Apr of it to 31-Mar of the next).
    Public NSYearStartYear As String = Nothing

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        NegativeStock()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
    End Sub

    ''' <summary>
    ''' Maps "01" to "12" to three-letter names, so "04" gives "Apr"; any other text, such as "4" or
    ''' "13", comes back unchanged.
    ''' </summary>
    Private Function getMonthName(ByVal Num As String) As String
        Try
            Select Case Num
                Case "01"
                    Return "Jan"
                Case "02"
                    Return "Feb"
                Case "03"
                    Return "Mar"
                Case "04"
                    Return "Apr"
                Case "05"
                    Return "May"
                Case "06"
                    Return "Jun"
                Case "07"
                    Return "Jul"
                Case "08"
                    Return "Aug"
                Case "09"
                    Return "Sep"
                Case "10"
                    Return "Oct"
                Case "11"
                    Return "Nov"
                Case "12"
                    Return "Dec"
            End Select
        Catch ex As Exception

        End Try
        Return Num
    End Function

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' A failed delete is ignored here, so the write below is still attempted.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' CRLF comes first among the separators so a Windows line ending splits once rather
            ' than leaving an empty line; None keeps genuinely empty lines.
            Dim xmlline As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lines As New List(Of String)(xmlline)
            ' Walks backwards so RemoveAt never shifts lines not yet checked.
            For i = lines.Count - 1 To 0 Step -1
                If (lines(i).Contains("<UDF:") = True Or lines(i).Contains("</UDF:") = True) Then
                    lines.RemoveAt(i)
                End If
            Next

            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", lines)
        Catch ex As Exception
            ' Write errors go to the caller.
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(obj As Object)
        Try

            Try

                System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
                obj = Nothing

            Catch ex As Exception

                obj = Nothing

            End Try

        Finally

            ' Runs whether or not the release succeeded.
            GC.Collect()

        End Try
    End Sub

End Class
