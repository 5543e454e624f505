' Supports a form that picks a reporting period and writes an XML file. Choosing Custom looks up
' the active financial year start and end, then shows GroupBox4; choosing Tally Gateway hides it.
' Cancel closes the form and switches Excel alerts and screen updating back on. The XML text is
' saved to a fixed path under pfFolderPath with lines holding UDF tags removed.
Imports System.IO
Imports System.Management.Instrumentation
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Xml
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports Newtonsoft.Json
Imports l = TallyConnector.clsConnector
Partial Public Class Frm_GSTUQC
    Inherits System.Windows.Forms.Form

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True

    End Sub


    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            ' This only hides the group; showing it again is left to the Custom handler.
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
    ''' The match is exact on two-digit text, so "03" gives "Mar" while "3" or "13" comes back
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

                ' A failed delete is ignored, and WriteAllLines overwrites the file anyway.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' Listing CRLF first keeps a Windows line break from being split twice.
            Dim lst = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim l As New List(Of String)(lst)
            ' Walks backwards so RemoveAt does not shift entries still to be checked.
            For i As Integer = l.Count - 1 To 0 Step -1
                ' Whole lines with a UDF tag are dropped, so a UDF element spanning several lines
                ' keeps its inner lines.
                If l(i).Contains("<UDF:") = True Or l(i).Contains("</UDF:") = True Then
                    l.RemoveAt(i)

                End If
            Next

            System.IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", l)
        Catch ex As Exception

        End Try

    End Sub


    Private Sub releaseObject1(ByVal obj As Object)
        Try
            ' obj is ByVal, so setting it to Nothing clears only the local copy; GC.Collect runs
            ' either way.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

End Class
