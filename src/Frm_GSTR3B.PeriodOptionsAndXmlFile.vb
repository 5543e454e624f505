' Manages the GSTR3B form's closing and period choice, and prepares an XML file on disk. Closing
' the form also turns Excel alerts and screen updating back on. Choosing the custom option loads
' the active financial year's start and end before showing the custom period box. The XML helper
' replaces a fixed file under pfFolderPath with the given text, minus every line that carries a
' UDF tag.
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Http

Partial Public Class Frm_GSTR3B
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Restoring these host Excel settings leaves the application interactive again after the
        ' form is gone.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

    End Sub
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' The year bounds are loaded before the custom period box becomes visible.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Only the exact two-digit strings "01" to "12" are mapped, so "1" or "13" falls through and
    ''' comes back unchanged.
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
                If File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' Splitting on all three line-ending forms yields one entry per text line whatever the
            ' source used.
            Dim words As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim wordList As List(Of String) = New List(Of String)(words)

            ' Walking backward keeps RemoveAt from shifting the indices still to be checked.
            For i = wordList.Count - 1 To 0 Step -1
                ' Any line holding a UDF opening or closing tag is dropped whole, with whatever
                ' else shares that line.
                If wordList(i).Contains("<UDF:") Or wordList(i).Contains("</UDF:") Then
                    wordList.RemoveAt(i)
                End If
            Next

            File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", wordList)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Being in Finally, the collection runs whether or not the release throws.
            GC.Collect()
        End Try
    End Sub
End Class
