' Shows the criteria dialog and copies the query it stores into the criteria box, clears that box,
' and closes the form. Writes XML text to test_Db.XML with every line that holds a UDF tag
' removed.
Imports System.IO
Partial Public Class Frm_LedgerVoucherNew
    Inherits System.Windows.Forms.Form

    Private Sub Btn_criteria_Click(sender As Object, e As EventArgs) Handles Btn_criteria.Click
        Using frmCriteria As New Frm_DayBookcriteria()
            frmCriteria.ShowDialog()
        End Using
        ' Read only after ShowDialog returns, so the box gets whatever the dialog left in Ext_Qry.
        Txt_Criteria.Text = GlobalVariable1.Ext_Qry
    End Sub

    Private Sub Btn_Cancel_Click(sender As Object, e As EventArgs) Handles Btn_Cancel.Click
        Close()
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub

    Private Sub Btn_Help_Click(sender As Object, e As EventArgs) Handles Btn_Help.Click

    End Sub

    Private Sub Btn_Clear_Click(sender As Object, e As EventArgs) Handles Btn_Clear.Click
        Txt_Criteria.Text = ""
    End Sub

    Private Function ConvertToLetter(num As Integer) As String
        ' Turns a 1-based column number into letters: 28 becomes 27, then Chr(1+64) & Chr(1+65)
        ' gives "AB"; input outside 1 to 702 returns "-".
        num = num - 1
        If num < 0 Or num >= 702 Then
            Return "-"
        Else
            If num < 26 Then
                Return Chr(num + 65)
            Else
                Return Chr(num \ 26 + 64) & Chr(num Mod 26 + 65)
            End If
        End If
    End Function

    Private Sub releaseObject1(obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub GetNewXMLFile(XmlStr As String)
        Try
            Try
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML") Then
                    File.Delete(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' CRLF is listed first so a Windows line break counts as one break, not two.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim linesList As New List(Of String)(lines)

            ' Walks backwards so RemoveAt never shifts lines still to be checked.
            For i As Integer = linesList.Count - 1 To 0 Step -1
                If linesList(i).Contains("<UDF:") Or linesList(i).Contains("</UDF:") Then
                    linesList.RemoveAt(i)
                End If
            Next

            File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\" & "test_Db.XML", linesList)
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
