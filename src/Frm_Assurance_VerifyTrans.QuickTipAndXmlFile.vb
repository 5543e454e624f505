' Holds helper routines for the assurance verification form, plus a button handler that opens the
' tip-of-the-day dialog. The helpers convert month numbers to abbreviations, filter text down to
' printable characters and turn column numbers into spreadsheet letters. They also write an XML
' string to test_Db.XML under pfFolderPath after dropping its UDF tag lines, and release COM
' objects. The helpers share no state except the pfFolderPath folder.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports System.Xml
Imports System.Data.Odbc
Imports Excel = Microsoft.Office.Interop.Excel
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports Microsoft.Office.Core


Partial Public Class Frm_Assurance_VerifyTrans
    Inherits Form


    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim objfrmTCAATTipOfDay As New Frm_TCAAT_TipOftheDay
        ' ShowDialog blocks until the tip form closes.
        objfrmTCAATTipOfDay.ShowDialog()
    End Sub

    'Get month name like:Jan, Feb...
    Private Function getMonthName(Num As String) As String
        Try
            ' Only exact two-digit strings match, so "1" or "13" falls through unchanged.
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

    'Keep only letters, digits, space and printable symbols
    Private Function Remove_HexDecimal(text As Object) As String
        Dim strResult As String = ""
        Dim strAllowed As String = "abcdefghijklmnopqrstuvwxyz1234567890 !""#$%&'()*+,-./@:;<=>?[\]^_`{|}~"
        ' Len of Nothing is 0, so an empty string is returned.
        Dim intLen As Integer = Len(text)
        For i As Integer = 1 To intLen
            ' Each character is lowercased only for the lookup, so uppercase letters pass and keep
            ' their case; tabs, line breaks and accented letters are dropped.
            If InStr(strAllowed, LCase(Mid(CStr(text), i, 1))) <> 0 Then strResult += Mid(CStr(text), i, 1)
        Next
        Return strResult
    End Function


    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' Delete failures are swallowed, while failures in the later steps are rethrown to
                ' the caller.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' CRLF is listed first, so each Windows line break counts as one break, not two.
            Dim strArr = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lines As New List(Of String)(strArr)

            ' Walking backwards keeps RemoveAt from shifting lines not yet checked.
            For i = lines.Count - 1 To 0 Step -1
                ' The whole line goes, including any other content on it.
                If (lines.Item(i).Contains("<UDF:") Or lines.Item(i).Contains("</UDF:")) Then lines.RemoveAt(i)
            Next

            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML", lines)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    'Convert column number to column letter like: A, B... AA, AB...
    Private Function ConvertToLetter(num As Integer) As String
        ' Example: 28 becomes 27, and 27 \ 26 = 1 gives "A", 27 Mod 26 = 1 gives "B", so "AB"; 702
        ' and above would need three letters and return "-".
        num = num - 1
        If num < 0 Or num >= 702 Then
            Return "-"
        Else
            If num < 26 Then
                Return Chr(num + 65)
            Else
                Return Chr(num \ 26 + 64) & Chr(num Mod 26 + 65)
            End If
        End If
    End Function

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub

End Class
