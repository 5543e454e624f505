' Gives the form helper routines. One turns a two-digit month string into a short month name.
' Another rewrites an XML string to a fixed file under pfFolderPath, dropping lines that carry UDF
' tags. A third releases COM objects. The cancel handler closes the form.
Imports System.IO

Partial Public Class Frm_Periodic

    Public PerYearStartYear As String = Nothing


    Private Sub Frm_Periodic_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btn_cancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the exact strings "01" to "12" map to month names. Any other input, such as "1" or
    ''' "13", comes back unchanged.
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


    ''' <summary>
    ''' Deletes any existing test_Db.XML first and ignores errors from that deletion. It then splits
    ''' XmlStr on CRLF, LF or CR and writes every line back except those containing "&lt;UDF:" or
    ''' "&lt;/UDF:".
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Dim strArr() As String
            Try
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            strArr = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            ' The lines are copied into a list so rows can be removed. The loop runs backwards so
            ' that RemoveAt never shifts a row that has not yet been checked.
            Dim elenco As New List(Of String)(strArr)
            'loop trought the list containing the rows of the text file 
            For i = elenco.Count - 1 To 0 Step -1
                'delete the row if contains the selected string  , index = i selected from the List 
                If elenco(i).Contains("<UDF:") Or elenco(i).Contains("</UDF:") Then
                    elenco.RemoveAt(i)
                End If
            Next i
            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", elenco)


        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Forces a garbage collection even when the release fails. Setting obj to Nothing clears only
    ''' this ByVal copy, not the caller's variable.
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
