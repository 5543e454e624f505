' Handles this form's cancel, help and period-option controls and adds helpers the form uses.
' Choosing the custom option loads the active financial year's start and end and shows the
' custom-period group, while the other option hides it. Other helpers turn a two-digit month into
' its short name, write an XML string to a fixed file path without its UDF tag lines, release COM
' objects, and strip blank rows from the active worksheet before saving the workbook.
Imports System.IO
Imports System.Net.Http.Headers
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Frm_GSTRates1
    Inherits System.Windows.Forms.Form

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click

        Me.Close()
        ' Screen updating and alerts are switched back on here, because other code may have turned
        ' them off before showing the form.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True

    End Sub
    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click

        Try
            ' Any failure to open the help file is swallowed, so the form stays open.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "GSTRates.html")
        Catch ex As Exception
        End Try


    End Sub
    Private Sub Rb_TallyGateway_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_TallyGateway.CheckedChanged
        If Rb_TallyGateway.Checked = True Then
            GroupBox4.Visible = False
        End If
    End Sub
    Private Sub Rb_Custom_CheckedChanged(sender As Object, e As EventArgs) Handles Rb_Custom.CheckedChanged
        If Rb_Custom.Checked = True Then
            GettingActiveFinYearStart()
            GettingActiveFinYearEnd()
            GroupBox4.Visible = True
        End If
    End Sub

    Private Function getMonthName(ByVal Num As String) As String
        Try
            ' Only zero-padded input matches: "03" gives "Mar", but "3" falls through and comes
            ' back unchanged.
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
                ' Any earlier file is deleted first, and a failed delete is ignored before the
                ' write is attempted.
                If IO.File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML") Then
                    IO.File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML")
                End If
            Catch ex As Exception

            End Try
            ' CRLF comes first in the separator list, so a CRLF pair counts as one break and
            ' leaves no empty line between.
            Dim StrArr As String() = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim buffer As List(Of String) = New List(Of String)(StrArr)
            ' The loop walks backwards, so RemoveAt never shifts lines that are still to be
            ' checked.
            For i As Integer = buffer.Count - 1 To 0 Step -1
                If (buffer(i).Contains("<UDF:") = True) Or (buffer(i).Contains("</UDF:") = True) Then
                    buffer.RemoveAt(i)
                End If
            Next
            IO.File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\test_Db.XML", buffer)
        Catch ex As Exception

        End Try

    End Sub
    Private Sub releaseObject1(obj As Object)
        Try
            Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' Runs whether or not the release succeeded.
            GC.Collect()
        End Try
    End Sub

    Private Sub EmpRow()
        Try
            StartPrB()
            '===Delete blank rows

            For i As Long = Globals.ThisAddIn.Application.ActiveSheet.usedrange.row + Globals.ThisAddIn.Application.ActiveSheet.usedrange.rows.count - 1 To 1 Step -1
                ' CountA returns zero only when no cell in the row holds anything.
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.rows(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.rows(i).entirerow.delete
                End If
            Next i
            Globals.ThisAddIn.Application.DisplayAlerts = False
            Globals.ThisAddIn.Application.ActiveWorkbook.Save()
            Globals.ThisAddIn.Application.DisplayAlerts = True
            EndPrb()
        Catch ex As Exception
            ' Ends the progress display on failure as well, so StartPrB always has a matching
            ' EndPrb.
            EndPrb()


        End Try

    End Sub

End Class
