' Handles the period options and XML output of the GSTR1 document summary form. Choosing the
' custom option calls the two active financial year routines and then shows the custom period
' group, while the Tally gateway option hides that group. XML text has its UDF tag lines removed
' and is written to a fixed file under the configured folder.
Imports System.IO
Imports System.Management
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Public Class Frm_GSTR1_Document_Summary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closing the form also sets Excel's alerts and screen updating back to True.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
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

    ''' <summary>
    ''' CheckedChanged also fires on uncheck; the Checked test skips that case.
    ''' </summary>
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Only exact two-digit text maps: "03" gives "Mar", but "3" falls through and comes back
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

    Private Sub GetNewXMLFile(XmlStr As String)
        Try

            ' A failed delete is ignored, since WriteAllLines below overwrites the file anyway.
            Try
                If IO.File.Exists(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try


            ' CRLF is listed first so Windows line endings split once rather than leaving empty
            ' lines.
            Dim linesList() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim LineList As New List(Of String)(linesList)

            ' Walking backwards keeps RemoveAt from shifting indexes still to be visited; a whole
            ' line goes if it holds any UDF tag.
            For i As Integer = LineList.Count - 1 To 0 Step -1

                If LineList(i).Contains("<UDF:") = True Or LineList(i).Contains("</UDF:") = True Then
                    LineList.RemoveAt(i)

                End If
            Next
            IO.File.WriteAllLines((GlobalVariable1.pfFolderPath & "\WINCER\T_CAAT\test_Db.XML"), LineList)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Setting obj to Nothing clears only this ByVal copy, not the caller's variable.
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
