' Sets the form's start and end pickers to an April-to-March year on load, and supplies helpers
' that turn column numbers into spreadsheet letters, release COM objects, and write an XML string
' to test_Db.XML under pfFolderPath without its UDF tag lines. Failures during load are ignored,
' while failures while writing the XML file reach the caller.
Imports System.IO
Imports System.Runtime.InteropServices

Imports Newtonsoft.Json

Partial Public Class Frm_LedgerVoucher
    Inherits System.Windows.Forms.Form

    Private Sub Frm_LedgerVoucher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            GettingActiveFinYearStart()
        Catch ex As Exception

        End Try
        Try
            GettingActiveFinYearEnd()
        Catch ex As Exception

        End Try

        Try
            Dim year As Integer
            ' In a month below 7 the current year is the end year, otherwise the next year is; in
            ' month 8 of year Y the range runs from 1 April Y to 31 March Y+1.
            If Date.Today.Month < 7 Then
                year = Date.Today.Year
            Else
                year = Date.Today.Year + 1
            End If

            Dim startDate As New Date(year - 1, 4, 1)
            Dim endDate As New Date(year, 3, 31)

            Me.Dtp_StartDate.Value = startDate
            Me.Dtp_EndDate.Value = endDate

            Me.Dtp_StartDate.Value = startDate
            Me.Dtp_EndDate.Value = endDate

            Me.Dtp_StartDate.Value = startDate
            Me.Dtp_EndDate.Value = endDate
        Catch ex As Exception

        End Try
    End Sub
    Private Function ConvertToLetter(ByVal num As Integer) As String

        ' Input is 1-based, so 28 becomes 27, giving Chr(1+64)="A" and Chr(1+65)="B", which is
        ' "AB". Anything outside 1 to 702 returns "-".
        num = num - 1
        If num < 0 Or num >= 702 Then Return "-"

        If (num < 26) Then
            Return Chr(num + 65)
        Else
            Return Chr(num \ 26 + 64) + Chr(num Mod 26 + 65)
        End If


    End Function
    Private Sub releaseObject1(ByVal obj As Object)

        Try
            Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try

    End Sub
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            ' A failed delete is ignored, so writing still goes ahead.
            Try
                If File.Exists(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML") Then
                    File.Delete(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            Dim lines As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)


            Dim filtered = New List(Of String)(lines)

            ' Walking backwards means RemoveAt never shifts an index that has not been checked
            ' yet.
            For i = filtered.Count - 1 To 0 Step -1
                If filtered(i).Contains("<UDF:") = True Or filtered(i).Contains("</UDF:") = True Then
                    filtered.RemoveAt(i)
                End If
            Next i

            System.IO.File.WriteAllLines(pfFolderPath + "\WINCER\T_CAAT\test_Db.XML", filtered)
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
