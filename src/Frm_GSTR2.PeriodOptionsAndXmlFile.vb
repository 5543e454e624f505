' Event handlers and helpers for a period-selection form that drives a host add-in application.
' The two radio buttons choose between the active financial year and a custom period by toggling
' GroupBox4. GetNewXMLFile writes a received XML string to test_Db.XML under pfFolderPath, minus
' any line with a UDF tag. Errors are swallowed throughout, so failures leave no message.
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Class Frm_GSTR2
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' These host flags are restored only after Close returns.
        Globals.ThisAddIn.Application.DisplayAlerts = True
        Globals.ThisAddIn.Application.ScreenUpdating = True
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "GSTR2.html")
        Catch ex As Exception

        End Try

    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' CheckedChanged also fires on unchecking, so this acts only when the button becomes
        ' checked.
        If Rb_TallyGateway.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GroupBox4.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Expects a two-digit, zero-padded month, for example "04" gives "Apr"; inputs such as "4" or
    ''' "13" fall through and come back unchanged.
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
                ' A failed delete is ignored, since WriteAllLines below overwrites the file
                ' anyway.
                If File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML") Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' vbCrLf is listed first so a CRLF pair splits as one break, not two with an empty
            ' line between.
            Dim lineArray() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim linesList As New List(Of String)(lineArray)

            ' Walking backward keeps RemoveAt from shifting lines not yet checked; each whole line
            ' containing an opening or closing UDF tag is dropped.
            For index As Integer = linesList.Count - 1 To 0 Step -1
                If linesList(index).Contains("<UDF:") Or linesList(index).Contains("</UDF:") Then
                    linesList.RemoveAt(index)
                End If
            Next

            Dim lineArrayList() As String = linesList.ToArray

            IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML", lineArrayList)
        Catch ex As Exception

        End Try
    End Sub
    ' Garbage Collector
    Private Sub releaseObject1(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs in Finally, so a collection happens even when the release throws.
            GC.Collect()
        End Try
    End Sub


End Class
