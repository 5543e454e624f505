' Handles period selection, closing and XML cleanup for a form hosted in an Excel add-in. Cancel
' closes the form and turns the host application's alerts and screen updating back on. Choosing
' the custom period loads the active financial year's start and end, then shows the date group
' box; the Rb_TallyGateway option hides it. getMonthName turns two-digit month strings into short
' names, and GetNewXMLFile saves a given XML string to a fixed file under pfFolderPath without its
' UDF lines.
Imports System
Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Security.Cryptography
Imports WindowsApplication1
Imports System.IO.Ports
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports WINCER_GRD
Imports WINCER_PF
Imports System.Data.OleDb
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Partial Public Class Frm_GST_eSugam
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Both Excel flags are set to True after Close is called, so the host shows alerts and
        ' redraws again.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' Only the newly checked button acts; the handler also runs on uncheck, and then it does
        ' nothing.
        If Rb_TallyGateway.Checked = True Then

            GroupBox4.Visible = False

        End If

    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only the exact strings "01" to "12" match, so "09" gives "Sep" but "9" or "13" comes back
    ''' unchanged.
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
                ' Any earlier output is deleted first, and a failed delete is ignored because
                ' WriteAllLines overwrites the file anyway.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db" & ".XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db" & ".XML")
                End If
            Catch ex As Exception

            End Try

            ' Splitting on all three line-ending styles makes each XML line one list entry.
            Dim strArr As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim lstStr As New List(Of String)(strArr)
            ' The loop runs backwards so RemoveAt never shifts entries that are still to be
            ' checked.
            For I As Integer = lstStr.Count - 1 To 0 Step -1
                ' Every line holding a UDF opening or closing tag is dropped whole, along with
                ' anything else on that line.
                If lstStr.Item(I).Contains("<UDF:") = True Or lstStr.Item(I).Contains("</UDF:") = True Then
                    lstStr.RemoveAt(I)
                End If
            Next
            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db" & ".XML", lstStr)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' ReleaseComObject frees the COM wrapper, and the forced collection in Finally runs
            ' whether or not the release succeeds.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub


End Class
