' Supports the sales-register form with its cancel, help and tip buttons and a set of helpers. The
' helpers turn month numbers into short names, rewrite an XML string to a file under pfFolderPath,
' turn column numbers into Excel letters, release COM objects, and prune columns of the active
' sheet in the host Excel application. The button handlers and both column routines all work
' through Globals.ThisAddIn.Application. Every routine except ConvertToLetter swallows its
' exceptions.
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json
Imports System.Windows.Forms
Imports System.Drawing
Imports iTextSharp.text.pdf
Imports Excel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop

Partial Public Class Frm_SalesRegister4Zen
    Inherits Form

#Region "Cancel & Help"

#Region " Btn_Cancel_Click "
    Private Sub Btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Cancel.Click
        Me.Close()
        ' Screen updating and alerts are switched back on after the form closes, so Excel is left
        ' in its normal interactive state.
        Globals.ThisAddIn.Application.ScreenUpdating = True
        Globals.ThisAddIn.Application.DisplayAlerts = True
    End Sub
#End Region

#Region " Btn_Help_Click "
    Private Sub Btn_Help_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Help.Click
        Try
            ' Opens the named topic in the help file held by TCAAT_gReHelpFile; any failure is
            ' ignored.
            Help.ShowHelp(Me, TCAAT_gReHelpFile, HelpNavigator.Topic, "SalesRegisters4Zen.html")
        Catch ex As Exception

        End Try
    End Sub
#End Region

#End Region

#Region "to open quicktip form."

#Region "btn_quicktip_click"
    Private Sub Btn_QuickTip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_QuickTip.Click
        Dim frmquicktip As Frm_TCAAT_TipOftheDay = New Frm_TCAAT_TipOftheDay

        frmquicktip.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        frmquicktip.Dispose()
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Only "01" through "12" are mapped; any other input, such as "1" or "13", is returned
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
            Try
                ' A failed delete is ignored because WriteAllLines below overwrites the file
                ' anyway.
                If (File.Exists(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")) Then
                    File.Delete(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML")
                End If
            Catch ex As Exception

            End Try

            ' Splitting on all three line-ending styles lets the filter below see single lines
            ' whatever the input uses.
            Dim lines() As String = XmlStr.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.None)
            Dim allLinesList As New List(Of String)(lines)
            ' Walks backwards so that RemoveAt never shifts lines that are still to be checked;
            ' drops every line with a UDF tag or the text CLASSNAME.
            For i As Int32 = allLinesList.Count - 1 To 0 Step -1
                If allLinesList(i).Contains("<UDF:") Or allLinesList(i).Contains("</UDF:") Then
                    allLinesList.RemoveAt(i)
                ElseIf allLinesList(i).Contains("CLASSNAME") Or allLinesList(i).Contains("/CLASSNAME") Then
                    allLinesList.RemoveAt(i)
                End If
            Next
            File.WriteAllLines(pfFolderPath & "\PRISAREX\T_CAAT\" & "test_Db.XML", allLinesList)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps a 1-based column number to letters: 1 gives "A", 27 gives num 26, so "A" and "A", which
    ''' is "AA", and 702 gives "ZZ". Anything outside 1 to 702 gives "-".
    ''' </summary>
    Private Function ConvertToLetter(num As Integer) As String
        num -= 1
        If num < 0 Or num >= 702 Then Return "-"

        If num < 26 Then
            Return Chr(num + 65)
        Else
            Return Chr(num \ 26 + 64) & Chr(num Mod 26 + 65)
        End If
    End Function

    Private Sub releaseObject1(obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            ' obj is passed ByVal, so this clears only the local copy; GC.Collect runs on every
            ' path.
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    Private Sub TL_DeleteColumn()
        Try
            ' Last used column is first used column plus count minus one; a used range C:F gives
            ' 3+4-1 = 6.
            Dim temprw As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            ' Goes right to left so that deleting a column does not shift the columns still to be
            ' checked; deletes every column with no filled cell.
            For i = temprw To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 0 Then
                    Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TL_BlankColumn()
        Try
            Dim temprw As Long = Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Column + Globals.ThisAddIn.Application.ActiveSheet.UsedRange.Columns.Count - 1
            For i = temprw To 1 Step -1
                If Globals.ThisAddIn.Application.WorksheetFunction.CountA(Globals.ThisAddIn.Application.ActiveSheet.Columns(i)) = 1 Then
                    ' Deletes a column only when its single filled cell is in row 1, which is a
                    ' header with no data.
                    If Globals.ThisAddIn.Application.ActiveSheet.cells(1, i).value IsNot Nothing Then
                        Globals.ThisAddIn.Application.ActiveSheet.Columns(i).EntireColumn.Delete
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

End Class
