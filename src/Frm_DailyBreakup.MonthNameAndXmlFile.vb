' Helpers for the daily breakup form that write an XML string to test_Db.XML under pfFolderPath's
' WINCER\T_CAAT folder with UDF tag lines dropped, turn two-digit month numbers into three-letter
' names, and release COM objects. The three members share no state with each other.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports System.Xml
Imports WINCER_Tab.CustomTabControl
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Web.UI
Imports Newtonsoft.Json
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Xml.XPath
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Microsoft.Office.Tools.Excel
Imports System.Data.OleDb
Imports Mixpanel
Imports Microsoft.Win32.TaskScheduler
Imports System.Drawing.Drawing2D
Imports System.Diagnostics.Eventing.Reader
Imports System.Web.UI.WebControls
Imports System.Web.Script.Serialization
Imports System.Data.SqlTypes
Imports iTextSharp.text.pdf
Imports iTextSharp
Imports System.Net.WebRequestMethods
Imports System.Security.Policy
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Threading.CancellationTokenSource
Imports System.Net.Http
Imports File = System.IO.File
Imports System.Net.Mime.MediaTypeNames
Imports WINCER_LOG
Partial Public Class Frm_DailyBreakup
    Inherits System.Windows.Forms.Form
#Region "Other Events"

#Region "GetNewXMLFile"
    ''' <summary>
    ''' Saves XmlStr as test_Db.XML with every line holding a UDF open or close tag removed. A failed
    ''' write is raised to the caller; other errors are swallowed.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Dim writeError As Exception = Nothing
        Try
            Try
                ' A failed delete is ignored because WriteAllLines later overwrites any existing
                ' file anyway.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' vbCrLf is listed first so a CRLF pair counts as one break rather than two, which
            ' would yield extra empty lines.
            Dim lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            ' Every call waits three seconds here before filtering, whatever state the file is in.
            Threading.Thread.Sleep(3000)
            Try
                Dim lst1 As New List(Of String)(lines)

                ' Walking from the end keeps RemoveAt from shifting lines not yet checked;
                ' removing index 5 leaves indices 0 to 4 intact.
                For i As Integer = lst1.Count - 1 To 0 Step -1
                    ' The match is on the whole line, so any line containing a UDF tag is dropped
                    ' entirely, whatever else it holds.
                    If lst1(i).Contains("<UDF:") Or lst1(i).Contains("</UDF:") Then
                        lst1.RemoveAt(i)
                    End If
                Next
                ' WriteAllLines rejoins the lines with Environment.NewLine, so the output uses one
                ' line-ending style.
                System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML", lst1)
            Catch ex As Exception
                ' The error is kept so it survives the outer catch and is rethrown after it.
                writeError = ex
            End Try
        Catch ex As Exception
        End Try
        If writeError IsNot Nothing Then
            Throw New IOException("Could not write test_Db.XML.", writeError)
        End If
    End Sub
#End Region

#Region "getMonthName"
    ''' <summary>
    ''' Only exact strings "01" through "12" map; "1", "13" or an empty string come back unchanged
    ''' from the final Return.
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

#End Region

#Region "release obj"
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' Calling this with a non-COM object throws, and the catch absorbs that.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' A full garbage collection runs on every call, whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub
#End Region

#End Region

End Class
