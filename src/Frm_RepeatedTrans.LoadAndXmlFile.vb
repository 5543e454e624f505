' Prepares the repeated-transactions form and the XML file it works from. On load it sets a
' default April-to-March date range, then calls the active-financial-year routines, TallyCrush and
' EndProgressBar, restores Excel screen updating and alerts, and closes the form if CrushTally is
' "Yes". A helper turns two-digit month numbers into short names. GetNewXMLFile writes XML text to
' a fixed file after removing every line that holds a UDF tag.
Imports System.IO

Partial Public Class Frm_RepeatedTrans
    Inherits System.Windows.Forms.Form

    Private Sub Frm_RepeatedTrans_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If GSTCAAT_SelectState = True Then
            QuickTip = "Repeated Transactions"
        Else
            QuickTip = "Repeated Transactions"
        End If

        Try
            Dim year As Integer
            ' A month before July picks the range ending this March, July onward the one ending
            ' next March. So in May the range runs from April last year to March this year, and in
            ' September from April this year to March next year.
            If Date.Today.Month < 7 Then
                year = Date.Today.Year
            Else
                year = Date.Today.Year + 1
            End If

            Dim startDate As New DateTime(year - 1, 4, 1)
            Dim endDate As New DateTime(year, 3, 31)

            Dtp_StartDate.Value = startDate
            Dtp_EndDate.Value = endDate

            Try
                GettingActiveFinYearStart()
            Catch ex As Exception

            End Try

            Try
                GettingActiveFinYearEnd()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        ' As in the period-wise trial balance: when the company cannot be read, TallyCrush sets
        ' CrushTally and the form closes instead of waiting for a run that cannot work.
        Try
            TallyCrush()
        Catch ex As Exception
        End Try
        EndProgressBar()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
        If CrushTally = "Yes" Then
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Only the exact strings "01" to "12" match. Anything else, such as "1", comes back unchanged.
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

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' Any old file is deleted first, and a failed delete is ignored.
                If System.IO.File.Exists(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML") Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' vbCrLf is listed first so a CRLF pair splits once, not into an extra empty line.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim data As New List(Of String)(lines)
            Dim i As Integer
            ' The loop walks backward so RemoveAt does not shift items that are still to be
            ' checked.
            For i = data.Count - 1 To 0 Step -1
                If data(i).Contains("<UDF:") Or data(i).Contains("</UDF:") Then
                    data.RemoveAt(i)
                End If
            Next
            ' A failed write is passed on, so the caller is told the file is missing.
            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT" & "\test_Db.XML", data)
        Catch ex As Exception
            ' A bare Throw passes the error up with its stack trace intact.
            Throw
        End Try
    End Sub

End Class
