' Provides helper routines and radio-button handlers for the form: a month-number lookup, a step
' that writes XML text to test_Db.XML without its UDF lines, release of COM objects, and
' visibility toggles for option groups. GetNewXMLFile takes the XML as a string and leaves the
' filtered copy on disk under pfFolderPath. Each handler acts only when its button becomes
' checked, so a group box's visibility follows whichever of its two linked buttons was last
' selected.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Net.Http
Imports Newtonsoft.Json

Partial Public Class Frm_RecPay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps "01" through "12" to three-letter month names; anything else, such as "1" or "13", is
    ''' returned unchanged.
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
        Return Num
    End Function

    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                ' A failed delete is swallowed, since WriteAllLines below overwrites the file
                ' anyway.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' Splitting on all three line-ending forms lets Windows, Unix or old Mac text be
            ' filtered line by line.
            Dim scope As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim result As New List(Of String)(scope)

            ' Walking backwards keeps RemoveAt from shifting lines that have not yet been checked.
            For i As Integer = result.Count - 1 To 0 Step -1
                If result(i).Contains("<UDF:") Or result(i).Contains("</UDF:") Then
                    result.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", result)

        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Collection runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub

    Private Sub Rb_LedgerWise_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_LedgerWise.CheckedChanged
        If Rb_LedgerWise.Checked = True Then
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Grouped_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Grouped.CheckedChanged
        If Rb_Grouped.Checked = True Then
            GroupBox4.Visible = True
        End If
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            GroupBox6.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' Both Getting calls run before GroupBox6 is shown.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox6.Visible = True
        End If
    End Sub

End Class
