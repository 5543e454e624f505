' Helpers for the columnar journal register form: they map month numbers to abbreviations, write a
' filtered copy of an XML string to a fixed file, turn Excel column numbers into letters, and
' release COM objects. The two radio-button handlers hide or show GroupBox4 for period selection.
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports WINCER_PF.GlobalVariable1
Imports System.Net.Http
Imports Newtonsoft.Json

Partial Public Class Frm_JournalRegisterColumnar
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only exact two-digit strings "01" to "12" are mapped, so "1" or "13" fall through and are
    ''' returned unchanged.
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
                ' The old file is deleted first, and any failure is swallowed so the write below
                ' still runs.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' Splitting on CRLF, LF and CR gives one entry per line whatever line endings the
            ' input uses.
            Dim linesOfXML() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim list As New List(Of String)(linesOfXML)
            ' Walking backward keeps RemoveAt from shifting indices that have not been visited
            ' yet.
            For i = list.Count - 1 To 0 Step -1
                ' Whole lines are dropped, so any other markup on a line holding a UDF or
                ' CLASSNAME tag is lost too.
                If list(i).Contains("<UDF:") Or list(i).Contains("</UDF:") Then
                    list.RemoveAt(i)
                ElseIf list(i).Contains("CLASSNAME") Or list(i).Contains("/CLASSNAME") Then
                    list.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", list)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub
    Private Function ConvertToLetter(ByVal num As Integer) As String
        num -= 1 ' adjust so it matches Excel columns

        ' Valid input is 1 to 702 (A to ZZ). For example, 28 becomes 27, then 27\26=1 gives "A"
        ' and 27 Mod 26=1 gives "B", so the result is "AB".
        If num < 0 Or num >= 702 Then
            Return "-" ' bad output
        ElseIf num < 26 Then
            Return Chr(num + 65) ' single letter
        Else
            Return Chr((num \ 26) + 64) & Chr((num Mod 26) + 65) ' double letter
        End If
    End Function
    Private Sub releaseObject1(obj As Object)
        Try
            Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this clears only the local reference and not the caller's.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' Unchecking does nothing here; GroupBox4 becomes visible again only when Rb_Custom
        ' becomes checked.
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' The financial-year start and end are loaded before the custom period box is shown.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True
        End If
    End Sub
End Class
