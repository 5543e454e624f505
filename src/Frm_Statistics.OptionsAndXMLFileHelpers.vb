' Supports the statistics form with option handlers and helpers that drive the host Excel
' application through Globals.ThisAddIn.Application. GetNewXMLFile rewrites test_Db.XML under
' pfFolderPath from an XML string with UDF lines removed. EmpRow deletes blank rows from the
' active sheet and saves the workbook. Cancel and EmpRow set DisplayAlerts back to True when they
' finish normally.
Imports WINCER_Tab.CustomTabControl
Imports WINCER_GRD
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.IO
Imports System.Xml
Imports WINCER_PF

Partial Public Class Frm_Statistics
    Inherits System.Windows.Forms.Form

    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' Help errors are swallowed, so a missing help file leaves the form open without any
            ' message.
            System.Windows.Forms.Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "AllVouchers.html")
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.Close()
        ' Closes the form, then turns Excel's alerts and screen updating back on.
        With Globals.ThisAddIn.Application
            .DisplayAlerts = True
            .ScreenUpdating = True
        End With
    End Sub

    ''' <summary>
    ''' Only the exact strings "01" to "12" match; "1" or "13" falls through and is returned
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

    Private Sub GetNewXMLFile(ByVal XmlStr As String)
        Try
            Try
                ' A failed delete is ignored; WriteAllLines below overwrites the file anyway if it
                ' can.
                If File.Exists(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML") = True Then
                    System.IO.File.Delete(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception
                ''CRASH SO USED TRY CATCH HERE
            End Try
            ' CRLF is listed first so it splits as one separator, not two.
            Dim strArray() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim linesList = New List(Of String)(strArray)
            ' Walking backwards keeps indexes valid as RemoveAt shifts lines down; a line like
            ' "<UDF:X>1</UDF:X>" is dropped whole, value included.
            For i As Integer = linesList.Count - 1 To 0 Step -1
                If linesList.Item(i).Contains("<UDF:") = True Or linesList.Item(i).Contains("</UDF:") = True Then
                    linesList.RemoveAt(i)
                End If
            Next
            System.IO.File.WriteAllLines(pfFolderPath & "\WINCER\T_CAAT\test_Db.XML", linesList)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Private Sub releaseObject1(ByVal obj As Object)
        Try
            Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' This clears only the local parameter; the caller's reference is untouched.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        ' GroupBox4 is hidden only when this becomes checked; the Custom handler shows it again.
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If
    End Sub

    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            ' Financial-year bounds are loaded before the custom range box is shown.
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True
        End If
    End Sub

    Private Sub EmpRow()
        Try

            StartPrB()

            ' Last used row is first row plus row count minus one, e.g. rows starting at 3 with 10
            ' rows end at 12; counting down means a deletion never shifts an unchecked row.
            Dim count As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1
            For i As Long = count To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete()
                End If
            Next
            With Globals.ThisAddIn.Application
                ' Alerts are suppressed so the save raises no prompt.
                .DisplayAlerts = False
                .ActiveWorkbook.Save()
                .DisplayAlerts = True
            End With
            EndPrb()
        Catch ex As Exception
            ' The progress display is closed on failure too; the error itself is discarded.
            EndPrb()
        End Try
    End Sub


    Private Sub Chk_SelectAll_Click(sender As Object, e As EventArgs) Handles Chk_SelectAll.Click
        ' Copies the select-all state to the three other boxes.
        If Chk_SelectAll.Checked = True Then
            Chk_Equal.Checked = True
            Chk_Greater.Checked = True
            Chk_All.Checked = True
        Else
            Chk_Equal.Checked = False
            Chk_Greater.Checked = False
            Chk_All.Checked = False
        End If
    End Sub
End Class
