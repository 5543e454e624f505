' Form helpers for exporting data into Excel through the add-in host. Closing the form restores
' Excel's screen updating and alerts. Other helpers convert month numbers to short names, filter
' text down to a fixed character set, strip UDF lines from XML text into a file under
' GlobalVariable1.pfFolderPath, turn column numbers into letters and release COM objects.
Partial Class Frm_ExportInventoriesVouchersFromTally
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Both settings are set back to True after closing, whatever they were before.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
#Region "OK get Month Name"
    ''' <summary>
    ''' Only the exact two-digit strings "01" to "12" are mapped; anything else, such as "1", is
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
#End Region
#Region "LCoD_RemoveHexDecimal"
    Private Function Remove_HexDecimal(ByVal text As Object) As String
        Dim strText As String = ""
        Dim strStandardChars As String = "abcdefghijklmnopqrstuvwxyz1234567890 !" & Chr(34) & "#$%&'()*+,-./@:;<=>?[\]^_`{|}~"
        Dim intCount As Integer
        Dim intCurrentChr As Integer

        intCount = Len(text)
        For intCurrentChr = 1 To intCount
            ' A character is kept when its lowercase form is in the allowed set, so letters of
            ' either case survive while tabs, line breaks and other characters are dropped; for
            ' example "A" & vbTab & "b" becomes "Ab".
            If InStr(strStandardChars, LCase(Mid(text, intCurrentChr, 1))) Then
                strText = strText & Mid(text, intCurrentChr, 1)
            End If
        Next
        strText = strText
        Remove_HexDecimal = strText
    End Function
#End Region
#Region "Ok have code for remove Nodes Will work on after few day"
    Private Sub GetNewXMLFile(XmlStr As String)
        Try

            ' Any earlier output file is deleted first, and failures here are ignored.
            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")

                End If
            Catch ex As Exception

            End Try
            Dim fileName As [String] = XmlStr

            Dim CombinedLines As [String]() = fileName.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)

            Dim MyList As New List(Of String)(CombinedLines)
            ' Walking backwards keeps RemoveAt from shifting lines that have not been checked yet.
            For Counter As Integer = MyList.Count - 1 To 0 Step -1
                ' Whole lines are dropped, so other content on a line with a UDF tag is lost too.
                If (MyList(Counter).ToString.Contains("<UDF:")) Or (MyList(Counter).ToString.Contains("</UDF:")) Then
                    MyList.RemoveAt(Counter)
                End If

            Next
            IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", MyList)
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region
#Region "ConvertToLetter"
    Private Function ConvertToLetter(num As Integer) As String
        num = num - 1
        ' Valid input is 1 to 702, giving A to ZZ. For 28, num is 27, so 27 \ 26 = 1 gives "A" and
        ' 27 Mod 26 = 1 gives "B", making "AB".
        If num < 0 Or num >= 702 Then
            Return "-"
        ElseIf num < 26 Then
            Return Chr(num + 65)
        Else
            Return Chr(num \ 26 + 64) + Chr(num Mod 26 + 65)

        End If
    End Function

#End Region
#Region "releaseObject1"
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            '[Release the Com object]
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this clears only the local copy and not the caller's
            ' variable.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub
#End Region

End Class
