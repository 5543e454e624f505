' Sets up and drives a journal voucher register form inside an Excel add-in. On load it puts an
' April-to-March financial year into the two date pickers and reads the installed Excel version
' string from the registry into msoffice. The buttons open a mode-specific help topic, close the
' form and turn Excel screen updating and alerts back on, or hand off to JournalBasic. Private
' helpers turn month numbers into short names, filter an XML string into a fixed file, map column
' numbers to letters and release COM objects.
Imports System.IO
Imports Microsoft.Office.Interop.Excel
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Tools
Imports System.Xml
Imports System.Resources
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Linq.Expressions
Imports System.Reflection.Emit
Imports System.Security.Cryptography
Imports Microsoft.Win32

Partial Public Class Frm_JournalReg_Basic
    Inherits System.Windows.Forms.Form

    Private Sub Frm_JournalReg_Basic_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' GSTCAAT_SelectState is tested first, so it decides the tip when both mode flags are set.
        If GSTCAAT_SelectState = True Then
            QuickTip = "Journal - Vouchers"
        ElseIf TCAAT_Pro_SelectState = True Then
            QuickTip = "Journal-Vouchers"
        Else
            QuickTip = "Journal - Vouchers"
        End If
        Try
            Dim YearStart As Integer
            ' Months before July belong to the year that began the previous April: in May of year
            ' Y, YearStart is Y, giving 1 Apr Y-1 to 31 Mar Y; in August of Y, YearStart is Y+1.
            If DateTime.Today.Month < 7 Then
                YearStart = DateTime.Today.Year
            Else
                YearStart = DateTime.Today.Year + 1
            End If
            Dim startYearDate As New DateTime((YearStart - 1), 4, 1)
            Dim endYearDate As New DateTime(YearStart, 3, 31)
            Dtp_StartDate_Vch.Value = startYearDate
            Dtp_EndDate_Vch.Value = endYearDate
        Catch ex As Exception

        End Try

        Try
            ' If either key is absent, OpenSubKey returns Nothing and the exception that follows
            ' is swallowed, leaving msoffice unchanged.
            Dim regKey As RegistryKey = My.Computer.Registry.ClassesRoot.OpenSubKey("Excel.Application").OpenSubKey("CurVer")
            msoffice = regKey.GetValue("").ToString()
            regKey.Close()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdHelp_Click(sender As System.Object, e As System.EventArgs) Handles cmdHelp.Click
        Try
            ' This tests TCAAT_Pro_SelectState before GSTCAAT_SelectState, the reverse of the
            ' order used on load.
            If TCAAT_Pro_SelectState = True Then
                System.Windows.Forms.Help.ShowHelp(Me, gReHelpFile_TCPro, System.Windows.Forms.HelpNavigator.Topic, "JournalRegisterVouchers.html")
            ElseIf GSTCAAT_SelectState = True Then
                System.Windows.Forms.Help.ShowHelp(Me, GSTCAAT_gReHelpFile, System.Windows.Forms.HelpNavigator.Topic, "JournalVouchers.html")
            Else
                System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, System.Windows.Forms.HelpNavigator.Topic, "JournalRegisterVouchers.html")
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub cmdCancel_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Excel screen updating and alerts come back on after the form closes, whichever mode is
        ' active.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub cmdOK_Click(sender As System.Object, e As System.EventArgs) Handles cmdOK.Click
        JournalBasic()
    End Sub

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
        ' Input other than "01" to "12", such as "1" or "13", comes back unchanged.
        Return Num
    End Function
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' The old output file is removed first, and a failed delete is ignored.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try
            Dim split As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim ListO As List(Of String) = New List(Of String)(split)
            ' The loop walks backwards so RemoveAt never shifts entries that are still to be
            ' checked.
            For i As Integer = ListO.Count - 1 To 0 Step -1
                ' A line is dropped if it holds a UDF opening or closing tag or the text CLASSNAME
                ' anywhere in it.
                If ListO(i).Contains("<UDF:") Or ListO(i).Contains("</UDF:") Then  'Fall into pattern
                    ListO.RemoveAt(i)
                ElseIf ListO(i).Contains("CLASSNAME") Or ListO(i).Contains("/CLASSNAME") Then  'Fall into pattern
                    ListO.RemoveAt(i)
                Else  'Retain in list
                End If

            Next
            ' The remaining lines are written with the platform line ending, whatever breaks the
            ' input used.
            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", ListO)
            Exit Sub
        Catch ex As Exception

        End Try
    End Sub
    Private Function ConvertToLetter(ByVal num As Integer) As String
        ' Takes a 1-based column number. For example, 28 becomes 27, and 27\26=1 gives "A" while
        ' 27 Mod 26=1 gives "B", so the result is "AB". Inputs 1 to 702 map to A to ZZ, and
        ' anything else gives "-".
        num -= 1
        If num < 0 Or num >= 702 Then
            Return "-"
        End If

        If num < 26 Then
            Return (Chr(Asc("A") + num))
        Else
            Return (Chr(Asc("@") + (num \ 26))) & (Chr(Asc("A") + (num Mod 26)))
        End If
    End Function
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' This clears only the local ByVal copy, so the caller's reference is unchanged, and
            ' GC.Collect runs whether or not the release succeeded.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
End Class
