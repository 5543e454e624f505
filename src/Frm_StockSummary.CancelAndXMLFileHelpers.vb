' Holds helpers for the stock summary form: closing it, turning a two-digit month into a
' three-letter name, rewriting an XML response to a file without its UDF lines, and releasing
' Excel COM objects. GetNewXMLFile is the fallback the stock routines use when a response string
' fails to parse as XML, and releaseObject1 follows the clipboard paste into a worksheet.
Imports System.IO
Imports System.Management
Imports System.Net.Http
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports RestSharp
Imports T_CAAT.Frm_StockSummary
Imports TaskScheduler

Partial Public Class Frm_StockSummary
    Inherits System.Windows.Forms.Form


    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Only an exact two-digit match is mapped; for example "07" gives "Jul".
    ''' </summary>
    Private Function getMonthName(Num As String) As String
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
        ' Any input other than "01" to "12", such as "1" or "13", comes back unchanged.
        Return Num
    End Function
    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' A failed delete is ignored, since WriteAllLines below replaces any existing file
                ' anyway.
                If (File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")) Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' vbCrLf is listed first so a CR LF pair splits once instead of leaving an empty line;
            ' None keeps genuine blank lines.
            Dim myArr As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim theList As List(Of String) = New List(Of String)(myArr)
            ' Walks backwards so RemoveAt never shifts an index the loop has yet to visit.
            For j As Integer = theList.Count - 1 To 0 Step -1
                ' The whole line is dropped, including anything else written on it beside the UDF
                ' tag.
                If (theList.Item(j).Contains("<UDF:")) Or (theList.Item(j).Contains("</UDF:")) Then
                    theList.RemoveAt(j)
                End If
            Next
            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML", theList)

        Catch ex As Exception
            ' Rethrows so the caller's own handler sees the failure.
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)

        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' This clears only the ByVal copy; the caller's variable still holds the reference.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing

        Finally
            ' Runs in Finally, so a collection is forced on every call, including when
            ' ReleaseComObject throws.
            GC.Collect()
        End Try

    End Sub


End Class
