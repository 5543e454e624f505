' Holds helper routines and button handlers for the ledgers form. An XML string is rewritten to
' test_Db.XML under pfFolderPath after every line containing a UDF tag is dropped. A two-digit
' month code is turned into a three-letter name, and a COM object is released with a forced
' collection. The buttons close the form and restore the host Office application's alerts and
' screen updating, show a tip dialog, or open a help topic.
Imports System.Windows.Forms.DataVisualization.Charting
Imports WINCER_GRD
Imports System.IO
Imports System.Collections.Generic
Imports WINCER_Tab
Imports Newtonsoft.Json.JsonConvert
Imports WINCER_Tab.CustomTabControl
Imports Newtonsoft.Json
Imports System.Threading
Imports Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Public Class Frm_LedgersWithDailyBreakUps
    Inherits System.Windows.Forms.Form

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Dim Arr_XmlStr As String()
            Try
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            ' vbCrLf is listed first so a Windows line ending matches as one separator, e.g. "a" &
            ' vbCrLf & "b" gives two lines, not three with an empty one.
            Arr_XmlStr = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Thread.Sleep(3000)
            Try
                Dim ListData = New List(Of String)(Arr_XmlStr)
                ' Walks backwards so RemoveAt never shifts an index that is still to be visited.
                For i = ListData.Count - 1 To 0 Step -1
                    If ListData(i).Contains("<UDF:") = True Or ListData(i).Contains("</UDF:") = True Then ListData.RemoveAt(i)
                Next

                File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", ListData)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    Private Function getMonthName(ByVal Num As String) As String
        Try
            ' Only the exact strings "01" to "12" match, so "1" or "13" falls through and is
            ' returned unchanged.
            If Num = "01" Then : Return "Jan"
            ElseIf Num = "02" Then : Return "Feb"
            ElseIf Num = "03" Then : Return "Mar"
            ElseIf Num = "04" Then : Return "Apr"
            ElseIf Num = "05" Then : Return "May"
            ElseIf Num = "06" Then : Return "Jun"
            ElseIf Num = "07" Then : Return "Jul"
            ElseIf Num = "08" Then : Return "Aug"
            ElseIf Num = "09" Then : Return "Sep"
            ElseIf Num = "10" Then : Return "Oct"
            ElseIf Num = "11" Then : Return "Nov"
            ElseIf Num = "12" Then : Return "Dec" : End If
        Catch ex As Exception
        End Try
        Return Num
    End Function
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' The Finally block forces a garbage collection whether or not the release throws.
            Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

#Region "-----Button Events-----"
    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Me.Close()

        'setting the office working environment to normal
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub Btn_QuickTip_Click(sender As Object, e As EventArgs) Handles Btn_QuickTip.Click
        Dim frm As New Frm_TCAAT_TipOftheDay
        frm.ShowDialog()
    End Sub
    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "SpecificLedgers.html")
        Catch ex As Exception
        End Try
    End Sub

#End Region


End Class
