' Writes the XML string to test_Db.XML under the PRISAREX\T_CAAT folder, dropping each line that
' holds a UDF opening or closing tag; releaseObject1 frees a COM object.
Imports System.IO
Imports System.Xml
Imports Microsoft.Win32.TaskScheduler
Imports Newtonsoft.Json
Imports System.Net.Http
Imports ADODB
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.Runtime.InteropServices

Partial Public Class Frm_TallyBalanceSheet
    Inherits System.Windows.Forms.Form

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            ' A failed delete is swallowed, and WriteAllLines below overwrites any existing file
            ' anyway.
            Try

                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX" & "\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX" & "\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' A UDF tag sharing a line with other XML removes that whole line.
            Dim array As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(array)
            ' Walking backwards keeps RemoveAt from shifting indexes not yet checked.
            For i As Integer = (list.Count - 1) To 0 Step -1
                Dim first As String = list(i)
                If first.Contains("<UDF:") Or first.Contains("</UDF:") Then
                    list.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX" & "\T_CAAT\" & "test_Db.XML", list)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' Since obj is ByVal, this clears only the local copy, not the caller's variable.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs after success or failure.
            GC.Collect()
        End Try
    End Sub

End Class
