' Holds helpers for a form: one maps two-digit month strings to three-letter abbreviations, one
' writes XML text to a fixed file under GlobalVariable1.pfFolderPath after removing UDF tag lines,
' and one releases COM objects. The helpers share no state and do not call each other.
Imports System.IO
Imports System.Xml

Partial Public Class Frm_VerifyBalance
    Inherits System.Windows.Forms.Form

    Private Sub Frm_VerifyBalance_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btn_cancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only the exact strings "01" through "12" match, so input such as "1" or "13" is returned
    ''' unchanged.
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

    ''' <summary>
    ''' A failed delete is ignored so the write is still attempted; any later failure is swallowed
    ''' silently.
    ''' </summary>
    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                If System.IO.File.Exists(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
            End Try

            ' Splitting on all three newline forms lets each tag line be tested alone; a line
            ' holding a UDF tag is dropped whole, with any other content on it.
            Dim testLines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim myList As List(Of String) = New List(Of String)(testLines)
            ' Walking backward keeps the remaining indices valid as RemoveAt shifts later items
            ' down.
            For Lines As Integer = myList.Count - 1 To 0 Step -1
                If myList(Lines).Contains("<UDF:") = True Or myList(Lines).Contains("</UDF:") = True Then
                    myList.RemoveAt(Lines)
                End If
            Next

            System.IO.File.WriteAllLines(GlobalVariable1.pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", myList)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The Finally block forces a collection even when ReleaseComObject throws, for example on an
    ''' object that is not a COM object.
    ''' </summary>
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

End Class
