Imports System.Xml
Imports System.Data.OleDb
Imports WINCER_GRD.GridView
Imports System.IO
Imports System.Security.Cryptography

Imports System.Windows.Forms.DataVisualization.Charting
Imports Microsoft.Win32.TaskScheduler
Imports System.Runtime.Remoting.Lifetime
Imports System.Runtime.InteropServices
Imports System.Net.Http
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json

Imports System.Management


Partial Public Class Frm_FixedAssets
    Inherits System.Windows.Forms.Form

#Region "Control Declaration"
#End Region

    Private Sub Frm_FixedAssets_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try


            ' Determine the start and end dates of the financial year.



            Dim financialYearStart As Integer
            Dim financialYearEnd As Integer


            ' Get the current date
            Dim currentDate As DateTime = DateTime.Today

            ' Check if the current month is less than July
            ' If it is, then we are in the current calendar year
            If currentDate.Month < 7 Then
                ' Example: on 15 May 2024 this gives 1 Apr 2023 to 31 Mar 2024; on 15 Aug 2024 it
                ' gives 1 Apr 2024 to 31 Mar 2025.
                financialYearEnd = currentDate.Year
            Else
                ' Otherwise, we are in the next calendar year
                financialYearEnd = currentDate.Year + 1
            End If

            ' Set the current financial year beginning based on financialYearEnd
            financialYearStart = financialYearEnd - 1

            ' Get the start and end dates of the financial year
            Dim startDate As New DateTime(financialYearStart, 4, 1)
            Dim endDate As New DateTime(financialYearEnd, 3, 31)

            ' Set the values of the DateTimePickers
            Dtp_StartDate.Value = startDate
            ' Any exception leaves both pickers at their designer values.
            Dtp_EndDate.Value = endDate


        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Excel alerts and screen updating are restored when the form is cancelled.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' The fixed assets register is one of the MIS details, so it shares their topic.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "Mis_details.html")
        Catch ex As Exception
        End Try
    End Sub

    Private Function getMonthName(Num As String) As String
        Try
            ' Only exact two-digit values match; "1" or "Jan" falls through and comes back
            ' unchanged.
            If Num = "01" Then Return "Jan"
            If Num = "02" Then Return "Feb"
            If Num = "03" Then Return "Mar"
            If Num = "04" Then Return "Apr"
            If Num = "05" Then Return "May"
            If Num = "06" Then Return "Jun"
            If Num = "07" Then Return "Jul"
            If Num = "08" Then Return "Aug"
            If Num = "09" Then Return "Sep"
            If Num = "10" Then Return "Oct"
            If Num = "11" Then Return "Nov"
            If Num = "12" Then Return "Dec"
        Catch ex As Exception

        End Try
        Return Num
    End Function

    Private Sub GetNewXMLFile(XmlStr As String)
        Try

            Try
                Dim path As String = GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML"
                If IO.File.Exists(path) Then
                    IO.File.Delete(path)
                End If
            Catch ex As Exception

            End Try
            Dim rows() As String
            rows = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim RcdLst As New List(Of String)(rows)

            ' Walking backwards keeps RemoveAt from shifting lines not yet checked.
            For i As Integer = RcdLst.Count - 1 To 0 Step -1

                ' The whole line is dropped, with any other text on it; lines between an opening
                ' and a closing tag on separate lines stay.
                If RcdLst(i).Contains("<UDF:") Or RcdLst(i).Contains("</UDF:") Then
                    RcdLst.RemoveAt(i)
                End If
            Next

            ' A failure while splitting or writing is swallowed, and by then the old file may
            ' already be deleted.
            File.WriteAllLines(GlobalVariable1.pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", RcdLst)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is ByVal, so this clears only the local copy, not the caller's variable.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs even when the release throws, for example on an object that is not a COM
            ' object.
            GC.Collect()
        End Try
    End Sub

End Class
